''' <summary>
''' Handler signature for notifications after a document action completes.
''' </summary>
Public Delegate Sub DocumentEventHandler(sender As Object, e As DocumentEventArgs)
