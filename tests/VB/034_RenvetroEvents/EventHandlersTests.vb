Imports Renvetro.Events
Imports Xunit

Public Class EventHandlersTests

    <Fact>
    Public Sub HandlersRunInListOrder()
        Dim Calls As New List(Of String)
        Dim Handlers As New EventHandlers(Of EventArgs)
        ' Handlers are added first then second, and HandleEvent has to call them in that same
        ' order.
        Handlers.Add(New DelegateEventHandler(Of EventArgs)(Sub(s, e) Calls.Add("first")))
        Handlers.Add(New DelegateEventHandler(Of EventArgs)(Sub(s, e) Calls.Add("second")))
        Handlers.HandleEvent(Me, EventArgs.Empty)
        Assert.Equal(New String() {"first", "second"}, Calls.ToArray())
    End Sub

End Class
