''' <summary>
''' A do-nothing view: it ignores navigation, never raises Navigate, hands out a fresh empty
''' CommandCollection on each get, and throws when commands are assigned, so changes made through
''' one get are not kept.
''' </summary>
<CLSCompliant(True)> _
Public Class NullView
  Implements IView

  Public Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As Renvetro.Views.NavigationEventArgs) Implements IView.NavigationHandler
    'Do nothing
  End Sub
  Public Event Navigate(ByVal Sender As Object, ByVal EventArgs As Renvetro.Views.NavigationEventArgs) Implements IView.Navigate

  Public Property Commands() As CommandCollection Implements IView.Commands
    Get
      Return New CommandCollection
    End Get
    Set(ByVal value As CommandCollection)
      Throw New ApplicationException("Can't set the Commands object on a NullView")
    End Set
  End Property

End Class
