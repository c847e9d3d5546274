''' <summary>
''' Handler signature for document actions that may be cancelled before they happen.
''' </summary>
Public Delegate Sub DocumentCancelEventHandler(sender As Object, e As DocumentCancelEventArgs)
