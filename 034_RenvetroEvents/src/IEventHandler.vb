''' <summary>
''' Contract for objects that receive an event's sender and arguments.
''' </summary>
Public Interface IEventHandler(Of T As EventArgs)

    Sub HandleEvent(ByVal Sender As Object, ByVal e As T)

End Interface
