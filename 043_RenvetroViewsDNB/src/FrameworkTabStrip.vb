''' <summary>
''' Adapts a Windows Forms TabControl to ITabbedNavigator, mapping each alternate view to a TabPage
''' whose Name is the view's ID. User selection changes are raised again as SelectedTabChanged with
''' the page name. SelectTab selects by name with the handler detached, so programmatic selection
''' raises nothing.
''' </summary>
Public Class FrameworkTabStrip
    Inherits System.Windows.Forms.TabControl
    Implements ITabbedNavigator

    ''' <summary>
    ''' Last visibility requested through the interface. ClearTabs hides and CreateTab shows the
    ''' control without updating it.
    ''' </summary>
    Private _IsVisible As Boolean

    Public Sub New()
        _IsVisible = False
    End Sub

#Region "ITabbedNavigator"

    Private Property Visible() As Boolean Implements ITabbedNavigator.Visible
        Get
            Return _IsVisible
        End Get
        Set(ByVal Value As Boolean)
            _IsVisible = Value

            MyBase.Visible = Value
        End Set
    End Property

    Public Sub ClearTabs() Implements ITabbedNavigator.ClearTabs
        MyBase.TabPages.Clear()

        MyBase.Visible = False
    End Sub

    Public Sub CreateTab(ByVal View As AlternateViews.IAlternateView) Implements ITabbedNavigator.CreateTab
        Dim NewTab As New TabPage
        NewTab.Text = View.Text
        NewTab.Name = View.ID
        MyBase.TabPages.Add(NewTab)

        MyBase.Visible = True
    End Sub

    Private Sub Me_SelectedTabChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SelectedIndexChanged
        ' With no page selected there is no name to report, so nothing is raised.
        If MyBase.SelectedTab Is Nothing Then Return
        RaiseEvent SelectedTabChanged(Me, New TabChangedEventArgs(MyBase.SelectedTab.Name))
    End Sub

    Public Event SelectedTabChanged(ByVal sender As Object, ByVal e As TabChangedEventArgs) Implements ITabbedNavigator.SelectedTabChanged

    Public Sub SelectTab(ByVal Key As String) Implements ITabbedNavigator.SelectTab
        RemoveHandler MyBase.SelectedIndexChanged, AddressOf Me_SelectedTabChanged
        MyBase.SelectedTab = MyBase.TabPages.Item(Key)
        AddHandler MyBase.SelectedIndexChanged, AddressOf Me_SelectedTabChanged
    End Sub

#End Region

End Class
