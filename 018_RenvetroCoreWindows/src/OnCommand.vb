' Event handler that runs one command, looked up by CommandId in Commands, passing Arg only when
' it is set, so a Nothing Arg selects the parameterless Execute.
Imports Renvetro.Views
Public Class OnCommand
    Implements Events.IEventHandler(Of EventArgs)

    Public CommandId As String
    Public Arg As Object = Nothing

    Public Commands As Views.CommandCollection

    Public Sub HandleEvent(ByVal Sender As Object, ByVal e As EventArgs) Implements Events.IEventHandler(Of EventArgs).HandleEvent
        If Arg Is Nothing Then
            Commands(CommandId).Execute()
        Else
            Commands(CommandId).Execute(Arg)
        End If
    End Sub

End Class
