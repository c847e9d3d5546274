' Command that opens the column width dialog on the current selection of a WorkbookView.
Imports SpreadsheetGear.Windows.Forms
Imports Renvetro.Views

Namespace Windows.Forms
Public Class ColumnWidthCommand
    Implements ICommand


    Public Event AfterExecute As ICommand.AfterExecuteEventHandler Implements ICommand.AfterExecute

    Private _id As String
    Private _workbookView As WorkbookView

    Public Sub New(ByVal id As String, ByVal workbookview As WorkbookView)
        _id = id
        _workbookView = workbookview
    End Sub

    Public Function Enabled() As Boolean Implements ICommand.Enabled
        Return True
    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled
    End Function

    Public Sub Execute() Implements ICommand.Execute
        Using dialog As New ColumnWidthDialog
            ' The dialog reads the selection's width as soon as Range is assigned. Using disposes
            ' the form after ShowDialog returns.
            dialog.Range = _workbookView.RangeSelection
            dialog.ShowDialog()
        End Using
    End Sub

    Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
        ' The argument is ignored, so this behaves exactly like the parameterless Execute.
        Execute()
    End Sub

    Public Property ID() As String Implements ICommand.ID
        Get
            Return _id
        End Get
        Set(ByVal Value As String)
            _id = Value
        End Set
    End Property

    Public Function State() As Boolean Implements ICommand.State
        ' State is always False and Value is always Nothing. The command carries no toggle state
        ' and no result.
        Return False
    End Function

    Public Function Value() As Object Implements ICommand.Value
        Return Nothing
    End Function
End Class
End Namespace
