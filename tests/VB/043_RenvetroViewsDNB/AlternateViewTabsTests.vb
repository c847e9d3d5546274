Imports Renvetro.Views.AlternateViews
Imports Renvetro.Views.DNB
Imports Xunit

Public Class AlternateViewTabsTests

    ''' <summary>
    ''' Its properties only hold what the test assigns.
    ''' </summary>
    Private Class AlternateView
        Implements IAlternateView
        Public Property ID As String Implements IAlternateView.ID
        Public Property AlernateViewGroupID As String Implements IAlternateView.AlernateViewGroupID
        Public Property Text As String Implements IAlternateView.Text
        Public Property AlternateViews As IAlternateViewCollection Implements IAlternateView.AlternateViews
    End Class

    ''' <summary>
    ''' A plain ArrayList serves both lookups.
    ''' </summary>
    Private Class AlternateViewList
        Inherits ArrayList
        Implements IAlternateViewCollection
        Public Property AlernateViewGroupID As String Implements IAlternateViewCollection.AlernateViewGroupID
        ''' <summary>
        ''' The key lookup returns the first view whose ID equals key, or Nothing when none does.
        ''' Its setter ignores the value.
        ''' </summary>
        Private Property ByKey(ByVal key As String) As IAlternateView Implements IAlternateViewCollection.Item
            Get
                Return (From v As IAlternateView In Me Where v.ID = key).FirstOrDefault()
            End Get
            Set(ByVal value As IAlternateView)
            End Set
        End Property
        Private Property ByIndex(ByVal index As Integer) As IAlternateView Implements IAlternateViewCollection.Item
            Get
                ' The stored object is cast, so reading by index works only for IAlternateView
                ' items.
                Return DirectCast(MyBase.Item(index), IAlternateView)
            End Get
            Set(ByVal value As IAlternateView)
                MyBase.Item(index) = value
            End Set
        End Property
    End Class

    ''' <summary>A view host that shows whatever it is asked to and reports it.</summary>
    Private Class ViewHost
        Implements IDisplayAlternateView
        Public Shown As IAlternateView
        Public Event DisplayAlternateView(ByVal alternateView As IAlternateView, ByVal e As System.ComponentModel.HandledEventArgs) Implements IDisplayAlternateView.DisplayAlternateView
        Public Event AfterViewDisplayed(ByVal sender As Object, ByVal e As DisplayEventArgs) Implements IDisplayAlternateView.AfterViewDisplayed
        ''' <summary>
        ''' Display records the view and raises AfterViewDisplayed with it. DisplayAlternateView is
        ''' never raised by this host.
        ''' </summary>
        Public Sub Display(ByVal alternateView As IAlternateView) Implements IDisplayAlternateView.Display
            Shown = alternateView
            RaiseEvent AfterViewDisplayed(Me, New DisplayEventArgs(alternateView))
        End Sub
    End Class

    <Fact>
    Public Sub PickingATabDisplaysThatView()
        Dim Views As New AlternateViewList
        Dim Table As New AlternateView With {.ID = "table", .Text = "Table", .AlternateViews = Views}
        Dim Chart As New AlternateView With {.ID = "chart", .Text = "Chart", .AlternateViews = Views}
        Views.Add(Table)
        Views.Add(Chart)
        Dim Host As New ViewHost
        Dim Strip As New DotNetBarTabStrip
        ' The controller gets the strip and the host. The test then checks only the strip and
        ' Host.Shown.
        Dim Tabs As New Controller(Strip) With {.View = Host}

        ' Showing Chart makes one tab per view in Chart's collection, in list order, and selects
        ' the tab named by Chart's ID.
        Host.Display(Chart)
        Assert.Equal(New String() {"Table", "Chart"}, (From t As DevComponents.DotNetBar.TabItem In Strip.Tabs Select t.Text).ToArray())
        Assert.Equal("chart", Strip.SelectedTab.Name)

        ' Selecting a tab makes the host display that tab's view. The count staying at 2 means the
        ' second display did not add tabs again.
        Strip.SelectedTab = Strip.Tabs("table")
        Assert.Same(Table, Host.Shown)
        Assert.Equal(2, Strip.Tabs.Count)
    End Sub

End Class
