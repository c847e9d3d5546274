Imports SpreadsheetGear.Windows.Forms
Imports Renvetro.Views

Namespace Windows.Forms
''' <summary>
''' Asks for a row height and applies it to the rows of the current selection in the workbook
''' view, as ColumnWidthCommand does for columns.
''' </summary>
Public Class RowHeightCommand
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
        Return True
    End Function

    ''' <summary>
    ''' An empty answer (Cancel) leaves the height as it is; Val reads the leading number.
    ''' </summary>
    Public Sub Execute() Implements ICommand.Execute
        Dim range As SpreadsheetGear.IRange = _workbookView.RangeSelection
        Dim height As String = Nothing
        Try
            range.WorkbookSet.GetLock()
            height = range.EntireRow.RowHeight.ToString
        Catch
        Finally
            range.WorkbookSet.ReleaseLock()
        End Try
        height = InputBox("Row height:", "Row Height", height)
        If height = "" Then Exit Sub
        Try
            range.WorkbookSet.GetLock()
            range.EntireRow.RowHeight = Val(height)
        Catch
        Finally
            range.WorkbookSet.ReleaseLock()
        End Try
    End Sub

    Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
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
        Return False
    End Function

    Public Function Value() As Object Implements ICommand.Value
        Return Nothing
    End Function
End Class
End Namespace
