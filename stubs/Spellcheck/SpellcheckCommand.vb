' Stand-in for the spelling engine's command (Renvetro.Spellcheck.RS): the engine is outside code
' that can't be had, so the command walks nothing, reports itself disabled and does nothing.
Namespace Renvetro.Spellcheck.RS

    Public Class SpellcheckCommand
        Inherits Renvetro.Data.Command.CommandVisitorBase

        Public Sub New(ByVal Id As String)
            Me.ID = Id
        End Sub

        ''' <summary>
        ''' False checks only the editor the command sits in (the notes editor sets it so).
        ''' </summary>
        Public UseSpellCheckAllItemsDialog As Boolean = True

        Public Overrides Function Enabled() As Boolean
            Return False
        End Function

        Public Overrides Function Enabled(ByVal args As Object) As Boolean
            Return False
        End Function

        Public Overrides Sub Execute()
        End Sub

        Public Overrides Sub Execute(ByVal args As Object)
        End Sub

    End Class

End Namespace
