' Abstract base for a command that steps back from a formula. It holds the current and original
' table IDs, a range reference and the original table's view state. Subclasses trigger its two
' events through the On methods, so a hosting form can navigate to a named range or redisplay the
' original table.
Imports Renvetro.Core
Imports Renvetro.Fact
Imports Renvetro.Tables.Definitions

Namespace Windows.Forms

    Public MustInherit Class FormulaBackstepCommand
        Implements Views.ICommand

        Public Event AfterExecute(ByVal sender As Object) Implements Views.ICommand.AfterExecute
        Public Event NavigateToNamedRange(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Event DisplayOriginalTable(ByVal sender As Object, ByVal e As System.EventArgs)

        ''' <summary>
        ''' All four state fields are public and stay Nothing until a caller or subclass assigns
        ''' them.
        ''' </summary>
        Public OriginalTableDefinitionViewState As ITableDefinitionViewState

        Public TableID As String
        Public OriginalTableID As String
        Public GoToRangeReference As String

        Public MustOverride Function Enabled() As Boolean Implements Views.ICommand.Enabled

        Public MustOverride Function Enabled(ByVal args As Object) As Boolean Implements Views.ICommand.Enabled

        Public MustOverride Sub Execute() Implements Views.ICommand.Execute

        Public MustOverride Sub Execute(ByVal args As Object) Implements Views.ICommand.Execute

        Public MustOverride Property ID() As String Implements Views.ICommand.ID

        Public MustOverride Function State() As Boolean Implements Views.ICommand.State

        Public MustOverride Function Value() As Object Implements Views.ICommand.Value

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Visual Basic lets only the declaring class raise an event, so subclasses must call this
        ''' method to notify listeners; it is Overridable so a subclass can add work before or after
        ''' the notification.
        ''' </summary>
        Public Overridable Sub OnNavigateToNamedRange(ByVal sender As Object, ByVal e As System.EventArgs)
            RaiseEvent NavigateToNamedRange(sender, e)
        End Sub

        Public Overridable Sub OnDisplayOriginalTable(ByVal sender As Object, ByVal e As System.EventArgs)
            RaiseEvent DisplayOriginalTable(sender, e)
        End Sub

    End Class

End Namespace
