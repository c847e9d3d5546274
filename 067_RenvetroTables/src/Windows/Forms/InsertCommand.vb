' Abstract base for insert commands: subclasses supply every ICommand member, and the base adds
' column settings plus a GetInsertRule event that lets listeners hand a rule string back through a
' ByRef argument.
Namespace Windows.Forms
    Public MustInherit Class InsertCommand
        Implements Views.ICommand

        Public Event AfterExecute(ByVal sender As Object) Implements Views.ICommand.AfterExecute

        ''' <summary>
        ''' Both column fields start at 0 and IsUserAdded starts at False until a caller sets them.
        ''' </summary>
        Public InsertRuleColumn As Integer = 0
        Public DuplicateInsertColumn As Integer = 0
        Public IsUserAdded As Boolean

        Public MustOverride Function Enabled() As Boolean Implements Views.ICommand.Enabled

        Public MustOverride Function Enabled(ByVal args As Object) As Boolean Implements Views.ICommand.Enabled

        Public MustOverride Sub Execute() Implements Views.ICommand.Execute

        Public MustOverride Sub Execute(ByVal args As Object) Implements Views.ICommand.Execute

        Public MustOverride Property ID() As String Implements Views.ICommand.ID

        Public MustOverride Function State() As Boolean Implements Views.ICommand.State

        Public MustOverride Function Value() As Object Implements Views.ICommand.Value

        Public Event GetInsertRule(ByVal sender As Object, ByRef insertRule As String)

        ''' <summary>
        ''' Handlers get insertRule by reference, so an assignment they make reaches the caller;
        ''' with several handlers the last assignment wins, and with none the value comes back
        ''' unchanged.
        ''' </summary>
        Public Overridable Sub OnGetInsertRule(ByVal sender As Object, ByRef insertRule As String)
            RaiseEvent GetInsertRule(sender, insertRule)
        End Sub

    End Class
End Namespace
