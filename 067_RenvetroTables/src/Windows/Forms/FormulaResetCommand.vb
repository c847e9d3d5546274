' Abstract base for a formula reset command that stores a spreadsheet model and a set of formula
' resets for its subclasses, leaving every ICommand member to them.
Namespace Windows.Forms
    Public MustInherit Class FormulaResetCommand
        Implements Views.ICommand

        Public Event AfterExecute(ByVal sender As Object) Implements Views.ICommand.AfterExecute
        ''' <summary>
        ''' Backing fields for the two properties below; both are Nothing until assigned, so code
        ''' that reads them earlier gets Nothing.
        ''' </summary>
        Private _spreadsheetModel As ISpreadsheetModel
        Private _formulaResets As Definitions.FormulaResets

        Public MustOverride Function Enabled() As Boolean Implements Views.ICommand.Enabled
        Public MustOverride Function Enabled(ByVal args As Object) As Boolean Implements Views.ICommand.Enabled
        Public MustOverride Sub Execute() Implements Views.ICommand.Execute
        Public MustOverride Sub Execute(ByVal args As Object) Implements Views.ICommand.Execute
        Public MustOverride Property ID() As String Implements Views.ICommand.ID
        Public MustOverride Function State() As Boolean Implements Views.ICommand.State
        Public MustOverride Function Value() As Object Implements Views.ICommand.Value

        ''' <summary>
        ''' Plain get and set with no validation or change notification; the setter also accepts
        ''' Nothing.
        ''' </summary>
        Public Property SpreadsheetModel() As ISpreadsheetModel
            Get
                Return _spreadsheetModel
            End Get
            Set(ByVal value As ISpreadsheetModel)
                _spreadsheetModel = value
            End Set
        End Property

        Public Property FormulaResets() As Definitions.FormulaResets
            Get
                Return _formulaResets
            End Get
            Set(ByVal value As Definitions.FormulaResets)
                _formulaResets = value
            End Set
        End Property

    End Class

End Namespace
