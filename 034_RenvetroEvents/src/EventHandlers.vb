''' <summary>
''' Composite handler: a list of handlers that passes each event to every member, in list order.
''' </summary>
Public Class EventHandlers(Of T As EventArgs)
    Inherits List(Of IEventHandler(Of T))
    Implements IEventHandler(Of T)


    Public Sub HandleEvent(ByVal Sender As Object, ByVal e As T) Implements IEventHandler(Of T).HandleEvent

        For Each EventHandler As IEventHandler(Of T) In Me
            EventHandler.HandleEvent(Sender, e)
        Next

    End Sub


End Class
