' Shows alternate views; one event carries HandledEventArgs that subscribers may mark handled, the
' other reports the displayed view.
Imports System.ComponentModel

Namespace AlternateViews
Public Interface IDisplayAlternateView
  Event DisplayAlternateView(ByVal alternateView As IAlternateView, ByVal e As HandledEventArgs)
  Event AfterViewDisplayed(ByVal sender As Object, ByVal e As DisplayEventArgs)
  Sub Display(ByVal alternateView As IAlternateView)
End Interface
End Namespace
