Namespace AlternateViews
Public Interface IAlternateViewNavigator
#Region "Public Properties"

  'determines whether this should display controls to select alternate views
  Property Visible() As Boolean

  'set and get the curent alterante view
  Property CurrentView() As IAlternateView

  'set and get the collection of alernate views
  Property AlternateViews() As IAlternateViewCollection

#End Region

#Region "Public Methods"

  ''' <summary>
  ''' Has the same signature as the AfterViewDisplayed event, so it can be attached directly as that
  ''' event's handler.
  ''' </summary>
  Sub NotifyAfterViewDisplayed(ByVal sender As Object, ByVal e As DisplayEventArgs)

#End Region

End Interface
End Namespace
