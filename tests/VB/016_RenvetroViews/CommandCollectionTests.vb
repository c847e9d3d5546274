Imports Renvetro.Views
Imports Xunit

''' <summary>
''' Checks that a CommandCollection passes on the AfterExecute event of each command it holds to its
''' own AfterExecute handlers, with the command in the event arguments, and stops once the command
''' is removed by its ID. A small ICommand that raises AfterExecute from its parameterless Execute
''' stands in for an editor's command.
''' </summary>
Public Class CommandCollectionTests

    ' A member command that reports when it has run, as the editors' commands do.
    Private Class ReportingCommand
        Implements ICommand
        Public Event AfterExecute(ByVal sender As Object) Implements ICommand.AfterExecute
        Public Property ID As String Implements ICommand.ID
        Public Sub New(ByVal id As String)
            Me.ID = id
        End Sub
        ''' <summary>
        ''' Only this overload raises AfterExecute; the overload taking args does nothing, so the
        ''' test must call Execute() with no arguments.
        ''' </summary>
        Public Sub Execute() Implements ICommand.Execute
            RaiseEvent AfterExecute(Me)
        End Sub
        Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
        End Sub
        Public Function Enabled() As Boolean Implements ICommand.Enabled
            Return True
        End Function
        Public Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled
            Return True
        End Function
        Public Function State() As Boolean Implements ICommand.State
            Return False
        End Function
        Public Function Value() As Object Implements ICommand.Value
            Return Nothing
        End Function
    End Class

    <Fact>
    Public Sub AfterExecuteOfMembersIsRelayedUntilRemoved()
        Dim commands As New CommandCollection
        Dim relayed As New List(Of ICommand)
        AddHandler commands.AfterExecute, Sub(s, e) relayed.Add(e.Command)
        Dim bold As New ReportingCommand("bold")
        commands.Add(bold)
        commands("bold").Execute()
        commands.Remove("bold")
        bold.Execute()
        ' One entry only: the Execute after Remove must not reach the collection's handler.
        Assert.Equal({CType(bold, ICommand)}, relayed.ToArray())
    End Sub

End Class
