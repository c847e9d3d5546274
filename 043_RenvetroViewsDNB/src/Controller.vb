' Keeps any ITabbedNavigator in step with the alternate views of whatever the View displays. A
' display event goes from View to NotifyAfterViewDisplayed to CurrentView, which rebuilds the tabs
' when the collection changes and selects the tab by the view's ID. A user's tab change goes from
' the Navigator to Navigator_SelectedTabChanged to View.Display, with the view looked up by the
' tab's key. IgnoreNotify and the handler removal around SelectTab stop each direction from
' echoing back into the other.
Imports Renvetro.Views.AlternateViews

Public Class Controller
    Implements IAlternateViewNavigator

    Private _CurrentView As IAlternateView
    Private _AlternateViews As IAlternateViewCollection

#Region "Events from Subject"

    ''' <summary>
    ''' True only while this class is itself asking View to display, so the resulting
    ''' AfterViewDisplayed does not rebuild or reselect the tabs the user just clicked.
    ''' </summary>
    Dim IgnoreNotify As Boolean = False

    Public Sub NotifyAfterViewDisplayed(ByVal sender As Object, ByVal e As DisplayEventArgs) Implements IAlternateViewNavigator.NotifyAfterViewDisplayed
        If Not IgnoreNotify Then
            If e.AlternateView Is Nothing Then
                CurrentView = Nothing
            Else
                CurrentView = e.AlternateView
            End If
        End If
    End Sub

#End Region

#Region "Events from Navigator"

    Private WithEvents Navigator As ITabbedNavigator

    Public Sub New(ByVal Navigator As ITabbedNavigator)
        Me.Navigator = Navigator
    End Sub

    Private Sub Navigator_SelectedTabChanged(ByVal sender As Object, ByVal e As TabChangedEventArgs) Handles Navigator.SelectedTabChanged
        IgnoreNotify = True
        ' e.Key is the tab name, which the navigators set from the view's ID, so it indexes the
        ' collection by that ID.
        View.Display(_AlternateViews.Item(e.Key))
        IgnoreNotify = False
    End Sub

#End Region

    Private Property Visible() As Boolean Implements IAlternateViewNavigator.Visible
        Get
            Return Navigator.Visible
        End Get
        Set(ByVal Value As Boolean)
            Navigator.Visible = Value
        End Set
    End Property
    Public Property CurrentView() As IAlternateView Implements IAlternateViewNavigator.CurrentView
        Get
            Return _CurrentView
        End Get
        Set(ByVal Value As IAlternateView)
            'Prevent infinite loop by ignoring nested Sets
            If _CurrentView IsNot Value Then
                _CurrentView = Value
                If _CurrentView Is Nothing OrElse _CurrentView.AlternateViews Is Nothing Then
                    AlternateViews = Nothing
                Else
                    AlternateViews = _CurrentView.AlternateViews
                End If
            End If
            ' Tab selection runs even when the view is unchanged. The handler is detached around
            ' it so a programmatic select does not raise SelectedTabChanged and call View.Display
            ' again.
            If Value IsNot Nothing Then
                RemoveHandler Navigator.SelectedTabChanged, AddressOf Navigator_SelectedTabChanged
                Navigator.SelectTab(Value.ID)
                AddHandler Navigator.SelectedTabChanged, AddressOf Navigator_SelectedTabChanged
            End If
        End Set
    End Property
    Public Property AlternateViews() As IAlternateViewCollection Implements IAlternateViewNavigator.Alternateviews
        Get
            Return _AlternateViews
        End Get
        Set(ByVal Value As IAlternateViewCollection)
            'Prevent cyclic loop
            If _AlternateViews IsNot Value Then
                Dim aAlternateView As IAlternateView

                Navigator.ClearTabs()
                _AlternateViews = Value
                If Value IsNot Nothing Then
                    For Each aAlternateView In _AlternateViews
                        Navigator.CreateTab(aAlternateView)
                    Next
                End If
                ' Example: an empty but non-Nothing collection clears the tabs, which hides the
                ' navigator, and creates none, yet this line shows it again. Only Nothing leaves
                ' it hidden.
                Me.Visible = Value IsNot Nothing
            End If
        End Set
    End Property
    Private _View As IDisplayAlternateView
    Public Property View() As IDisplayAlternateView
        Get
            Return _View
        End Get
        Set(ByVal Value As IDisplayAlternateView)
            If _View IsNot Nothing Then
                RemoveHandler _View.AfterViewDisplayed, AddressOf NotifyAfterViewDisplayed
            End If

            _View = Value

            If _View IsNot Nothing Then
                RemoveHandler _View.AfterViewDisplayed, AddressOf NotifyAfterViewDisplayed
                AddHandler _View.AfterViewDisplayed, AddressOf NotifyAfterViewDisplayed
            End If
        End Set
    End Property

End Class
