' Maps command id strings to command objects that are all bound to one WorkbookView. CreateCommand
' tests the id against successive Select Case blocks and returns the first match. An id that no
' block lists yields Nothing, so callers must check for it.
Imports SpreadsheetGear.Windows.Forms
Imports Renvetro.Views

Namespace Windows.Forms
<CLSCompliant(False)> _
Public Class CommandFactory
    Inherits Renvetro.Tables.CommandFactory

    ''' <summary>
    ''' Every command created shares this view, so they all act on its current selection and
    ''' workbook.
    ''' </summary>
    Dim _workBookView As WorkbookView

    Public Sub New(ByVal workbookview As WorkbookView)
        _workBookView = workbookview
    End Sub

    Public Overrides Function CreateCommand(ByVal commandID As String) As ICommand
        Select Case commandID
            Case "cut", "delete", "copy", "paste", "undo", "redo", _
                 "percent", "currency"
                ' For these commands the id is passed as both of the first two constructor
                ' arguments.
                Return New WorkbookViewCommand(commandID, commandID, _workBookView)
        End Select

        Select Case commandID
            Case "deleteColumns", "deleteRows"
                Return New DeleteCommand(commandID, commandID, _workBookView)
        End Select

        Select Case commandID
            Case "insertRows", "insertColumns"
                Return New InsertCommand(commandID, commandID, _workBookView)
        End Select

        Select Case commandID
            Case "rowHide", "rowUnhide", "columnHide", "columnUnhide", "columnAutoFit"
                Return New WorkbookViewCommand2(commandID, commandID, _workBookView)
        End Select

        Select Case commandID
            Case "pasteSpecial"
                Return New PasteSpecialCommand(commandID, _workBookView)
            Case "goto"
                Return New GoToCommand(commandID, _workBookView)
            Case "sort"
                Return New SortCommand(commandID, commandID, _workBookView)
            ' These three ids share one command class and differ only in the id passed in.
            Case "formulaResetTable", "formulaResetRow", "formulaResetCell"
                Return New FormulaResetCommand(commandID, commandID, _workBookView)
            Case "formulaBackstep"
                Return New FormulaBackstepCommand(commandID, _workBookView)
            Case "insertFunction"
                Return New InsertFunctionCommand(commandID, _workBookView)
            Case "formatCells"
                Return New FormatCellCommand(commandID, _workBookView)
            Case "rowHeight"
                Return New RowHeightCommand(commandID, _workBookView)
            Case "columnWidth"
                Return New ColumnWidthCommand(commandID, _workBookView)
            Case "setPrintArea", "showPrintArea", "clearPrintArea"
                Return New PrintAreaCommand(commandID, commandID, _workBookView)

            Case "fillDown", "fillRight"
                Return New FillCommand(commandID, commandID, _workBookView)

            ' This id is also served by WorkbookViewCommand, like the clipboard and undo ids in
            ' the first block.
            Case "displayFormulaMessageBox"
                Return New WorkbookViewCommand(commandID, commandID, _workBookView)
        End Select

        Return Nothing
    End Function
End Class
End Namespace
