' Shows and drives alternate views from a DotNetBar tab strip. When the attached View reports a
' displayed view, NotifyAfterViewDisplayed sets CurrentView, which rebuilds one tab per entry of
' that view's AlternateViews and selects the tab whose text matches. A click works the other way:
' it asks View to display the collection entry at the selected tab's index. The tab list and
' _AlternateViews share one order, so a tab index and a collection index name the same view. View
' must be set before either direction does anything.
Imports Renvetro.Views.AlternateViews
Imports DevComponents.DotNetBar

Public Class AlternateViewsTabStrip
    Inherits DevComponents.DotNetBar.TabStrip
    Implements IAlternateViewNavigator

    Private _CurrentView As IAlternateView
    Private _AlternateViews As IAlternateViewCollection

#Region "Events from Subject"

    Public Sub NotifyAfterViewDisplayed(ByVal sender As Object, ByVal e As DisplayEventArgs) Implements IAlternateViewNavigator.NotifyAfterViewDisplayed
        If e.AlternateView Is Nothing Then
            CurrentView = Nothing
        Else
            CurrentView = e.AlternateView
        End If
    End Sub

#End Region

    Private Property Visible() As Boolean Implements IAlternateViewNavigator.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
        End Set
    End Property
    Public Property CurrentView() As IAlternateView Implements IAlternateViewNavigator.CurrentView
        Get
            Return _CurrentView
        End Get
        Set(ByVal Value As IAlternateView)
            Dim i As Integer
            Dim Iend As Integer

            _CurrentView = Value
            If _CurrentView Is Nothing Then
                'Clear the display
                AlternateViews = Nothing
            ElseIf _CurrentView.AlternateViews Is Nothing Then
                AlternateViews = Nothing
            Else
                AlternateViews = _CurrentView.AlternateViews
            End If

            ' Tabs are matched by Text because each TabItem here carries only the view's Text. The
            ' first match wins, so two views with the same Text select the earlier tab. After a
            ' Nothing view the AlternateViews setter has already emptied Tabs, so this block is
            ' skipped.
            If Tabs.Count > 0 Then
                Iend = Tabs.Count - 1
                For i = 0 To Iend
                    If Tabs.Item(i).Text = _CurrentView.Text Then
                        SelectedTab = Tabs.Item(i)
                        Exit For
                    End If
                Next
            End If
        End Set
    End Property
    Public Property AlternateViews() As IAlternateViewCollection Implements IAlternateViewNavigator.Alternateviews
        Get
            Return _AlternateViews
        End Get
        Set(ByVal Value As IAlternateViewCollection)
            ' Nothing hides the strip and drops every tab. Otherwise the tabs are rebuilt from
            ' scratch in enumeration order, which OnClick relies on.
            If Value Is Nothing Then
                _AlternateViews = Nothing
                Visible = False
                Tabs.Clear()
            Else
                Dim aAlternateView As IAlternateView
                Dim TabItem As TabItem

                _AlternateViews = Value
                Tabs.Clear()
                For Each aAlternateView In _AlternateViews
                    TabItem = New TabItem
                    TabItem.Text = aAlternateView.Text
                    Me.Tabs.Add(TabItem)
                Next
                Visible = True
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
                ' Removing before adding leaves one subscription even if this handler was already
                ' attached, so one display event never runs NotifyAfterViewDisplayed twice.
                RemoveHandler _View.AfterViewDisplayed, AddressOf NotifyAfterViewDisplayed
                AddHandler _View.AfterViewDisplayed, AddressOf NotifyAfterViewDisplayed
            End If
        End Set
    End Property
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
        If View IsNot Nothing Then
            View.Display(_AlternateViews.Item(SelectedTabIndex))
        End If
    End Sub
End Class
