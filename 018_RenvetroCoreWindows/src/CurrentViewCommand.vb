' Forwards enablement, execution, state and value queries to the command with the same ID on the
' desktop's current view. The command is looked up again on every call, so it follows the user
' switching views. When the current view is not an IView, a NullCommand built from the ID answers
' instead.
Imports Renvetro.Views

''' <summary>
''' Attempt to run a command and display an error message if the command is
''' unknown.
''' </summary>
Public Class CurrentViewCommand
    Implements ICommand

    Private CommandId As String
    Private Desktop As IDesktop

    Public Sub New(ByVal CommandId As String, ByVal Desktop As IDesktop)
        Me.CommandId = CommandId
        Me.Desktop = Desktop
    End Sub

    ''' <summary>
    ''' The lookup is by CommandId in the view's Commands collection, so what an unknown ID yields
    ''' depends on that collection.
    ''' </summary>
    Private Function GetCommand() As Views.ICommand
        If TypeOf Desktop.CurrentView Is IView Then
            Return CType(Desktop.CurrentView, IView).Commands(CommandId)
        Else
            Return New NullCommand(CommandId)
        End If
    End Function

    Public Function Enabled() As Boolean Implements ICommand.Enabled
        Return GetCommand.Enabled
    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled
        Return GetCommand.Enabled(args)
    End Function

    Public Sub Execute() Implements ICommand.Execute
        GetCommand.Execute()
    End Sub

    Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
        GetCommand.Execute(args)
    End Sub

    ''' <summary>
    ''' Changing the ID redirects all later calls, because GetCommand reads CommandId each time
    ''' rather than caching a command.
    ''' </summary>
    Public Property ID() As String Implements ICommand.ID
        Get
            Return CommandId
        End Get
        Set(ByVal value As String)
            CommandId = value
        End Set
    End Property

    Public Function State() As Boolean Implements ICommand.State
        Return GetCommand.State
    End Function

    Public Function Value() As Object Implements ICommand.Value
        Return GetCommand.Value
    End Function

    Public Event AfterExecute(ByVal sender As Object) Implements Views.ICommand.AfterExecute

End Class
