''' <summary>
''' Handler delegate types for document events, cancelable document events and GetDataItemEventArgs
''' notifications.
''' </summary>
Public Delegate Sub DocumentEventHandler(ByVal Sender As Object, ByVal e As DocumentEventArgs)
Public Delegate Sub DocumentCancelEventHandler(ByVal sender As Object, ByVal e As DocumentCancelEventArgs)

<CLSCompliant(True)> _
Public Delegate Sub GetDataItemHandler(ByVal sender As Object, ByVal e As GetDataItemEventArgs)
