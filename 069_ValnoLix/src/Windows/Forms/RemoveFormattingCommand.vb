' Defines an abstract ICommand that leaves both overloads of Execute and Enabled, as well as
' State, Value and ID, for subclasses to supply. Only the AfterExecute event is declared here.
Imports Renvetro.Views

Namespace Windows.Forms
Public MustInherit Class RemoveFormattingCommand
    Implements ICommand

    Public MustOverride Sub Execute() Implements ICommand.Execute

    Public MustOverride Sub Execute(ByVal args As Object) Implements ICommand.Execute

    Public MustOverride Function Enabled() As Boolean Implements ICommand.Enabled

    Public MustOverride Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled

    Public MustOverride Function State() As Boolean Implements ICommand.State

    Public MustOverride Function Value() As Object Implements ICommand.Value

    ''' <summary>
    ''' A Visual Basic event can be raised only by the class that declares it, so subclasses cannot
    ''' raise AfterExecute directly.
    ''' </summary>
    Public Event AfterExecute As ICommand.AfterExecuteEventHandler Implements ICommand.AfterExecute

    Public MustOverride Property ID() As String Implements ICommand.ID

End Class
End Namespace
