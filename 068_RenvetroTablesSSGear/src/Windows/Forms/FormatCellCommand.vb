' Opens a modal "Format Cells" RangeExplorer dialog for the active workbook set. While the dialog
' is open, the WorkbookView lock is held and the active sheet's content protection is cleared. The
' dialog gets one category-flag value when the view has no Tag and another when it has one. After
' the dialog closes, the saved protection flag is written back. The dialog is disposed and the
' lock released in Finally.
Imports System.Windows.Forms
Imports Renvetro.Views
Imports SpreadsheetGear
Imports SpreadsheetGear.Windows.Forms
Namespace Windows.Forms
Public Class FormatCellCommand
    Implements ICommand

    Public Event AfterExecute As ICommand.AfterExecuteEventHandler Implements ICommand.AfterExecute


    Private _id As String

    Private _workbookView As SpreadsheetGear.Windows.Forms.WorkbookView
    Public Sub New(ByVal id As String, ByVal workbookview As SpreadsheetGear.Windows.Forms.WorkbookView)
        _id = id
        _workbookView = workbookview
    End Sub
    Public Function Enabled() As Boolean Implements ICommand.Enabled
        Return True

    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled

    End Function

    Public Sub Execute() Implements ICommand.Execute
        Dim bProtectContents As Boolean
        ' Starts as Nothing so Finally can tell whether a dialog was created before any exception.
        Dim dlgFormatCell As RangeExplorer = Nothing


        Try


            _workbookView.GetLock()

            ' Saved before clearing, so the sheet's original protection can be put back once the
            ' dialog closes.
            bProtectContents = _workbookView.ActiveWorksheet.ProtectContents

            _workbookView.ActiveWorksheet.ProtectContents = False

            'This overrides the default Spreadsheetgear Format dialog box
            If _workbookView.Tag Is Nothing Then

                ' A view without a Tag gets this flag set; a tagged view gets the other value
                ' below.
                dlgFormatCell = New RangeExplorer(_workbookView.ActiveWorkbookSet, CType(31, RangeExplorerCategoryFlags))
            Else
                'OPEN TABLE SHEETS ARE HANDLED A BIT DIFFERENTLY IN THAT SOME PARAMETERS SUCH AS PROTECT LOCKED 
                'PERSIST AND ARE SET BY THE TABLE WORKSHEET
                dlgFormatCell = New RangeExplorer(_workbookView.ActiveWorkbookSet, CType(63, RangeExplorerCategoryFlags))
            End If

            dlgFormatCell.Text = "Format Cells"


            ' ShowDialog blocks until the user closes the dialog, and the workbook view stays
            ' locked for that whole time.
            dlgFormatCell.ShowDialog()

            _workbookView.ActiveWorksheet.ProtectContents = bProtectContents
        Catch
        Finally
            If dlgFormatCell IsNot Nothing Then
                dlgFormatCell.Dispose()
            End If
            _workbookView.ReleaseLock()
        End Try
    End Sub

    Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
        Me.Execute()
    End Sub

    Public Property ID() As String Implements ICommand.ID

        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Function State() As Boolean Implements ICommand.State

    End Function

    Public Function Value() As Object Implements ICommand.Value

    End Function


End Class
End Namespace
