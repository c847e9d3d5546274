''' <summary>
''' Names the command whose AfterExecute the collection is re-raising.
''' </summary>
<CLSCompliant(True)> _
Public Class CommandEventArgs
  Inherits System.EventArgs

  Public Command As ICommand

  Public Sub New(ByVal command As ICommand)
    Me.Command = command
  End Sub
End Class
