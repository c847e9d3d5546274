' Abstract base for a print area command that adds an abstract PrintArea string property, a public
' enabled flag and a helper that raises AfterExecute.
Namespace Windows.Forms
    Public MustInherit Class PrintAreaCommand
        Implements Views.ICommand

        Public Event AfterExecute(ByVal sender As Object) Implements Views.ICommand.AfterExecute

        ''' <summary>
        ''' Starts False and is separate from the abstract Enabled functions; nothing here links the
        ''' two.
        ''' </summary>
        Public PrintAreaCommandEnabled As Boolean = False

        Public MustOverride Function Enabled() As Boolean Implements Views.ICommand.Enabled

        Public MustOverride Function Enabled(ByVal args As Object) As Boolean Implements Views.ICommand.Enabled

        Public MustOverride Sub Execute() Implements Views.ICommand.Execute

        Public MustOverride Sub Execute(ByVal args As Object) Implements Views.ICommand.Execute

        Public MustOverride Property ID() As String Implements Views.ICommand.ID

        Public MustOverride Property PrintArea() As String

        Public MustOverride Function State() As Boolean Implements Views.ICommand.State

        Public MustOverride Function Value() As Object Implements Views.ICommand.Value

        ''' <summary>
        ''' Visual Basic lets only the declaring class raise an event, so subclasses call this
        ''' method to notify AfterExecute listeners.
        ''' </summary>
        Public Sub OnAfterExecute(ByVal sender As Object)
            RaiseEvent AfterExecute(sender)
        End Sub

    End Class
End Namespace
