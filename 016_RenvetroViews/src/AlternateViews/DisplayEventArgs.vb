' Carries the alternate view that was displayed; used by the AfterViewDisplayed event and the
' navigator's NotifyAfterViewDisplayed handler.
Imports System

Namespace AlternateViews
Public Class DisplayEventArgs
  Inherits EventArgs

  'this "view" is the one being displayed
  Private _alternateView As IAlternateView
  Public Sub New(ByVal alternateView As IAlternateView)
    Me.AlternateView = alternateView
  End Sub
  Public Property AlternateView() As IAlternateView
    Get
      Return _alternateView
    End Get
    Set(ByVal value As IAlternateView)
      _alternateView = value
    End Set
  End Property
End Class
End Namespace
