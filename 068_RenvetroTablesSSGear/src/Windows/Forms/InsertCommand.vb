Imports SpreadsheetGear
Imports System.Collections.ObjectModel
Imports Renvetro.Tables.Windows.Forms

Namespace Windows.Forms

    ''' <summary>
    ''' Inserts rows or columns at the selection of the workbook view. Rows of a table with an
    ''' insert-rule column go through InsertRowsHelper, which copies the row above down, zeroes the
    ''' inputs and writes the rule markers, repeated in the linked blocks that the duplicate-insert
    ''' column names. Tables added by the user get a plain insert through the command manager.
    ''' </summary>
    Public Class InsertCommand
        Inherits Renvetro.Tables.Windows.Forms.InsertCommand

        Private _id As String
        Private _workbookViewCommandId As String
        Private _workbookView As SpreadsheetGear.Windows.Forms.WorkbookView

        Public Sub New(ByVal id As String, ByVal workbookViewCommandId As String, ByVal workbookview As SpreadsheetGear.Windows.Forms.WorkbookView)
            _id = id
            _workbookViewCommandId = workbookViewCommandId
            _workbookView = workbookview
        End Sub

        ''' <summary>
        ''' Columns only in tables added by the user. Rows need an insert-rule column whose value on
        ''' the first selected row (or the one the host supplies through GetInsertRule) is a first,
        ''' middle or last row of an insert block.
        ''' </summary>
        Public Overrides Function Enabled() As Boolean
            Select Case _workbookViewCommandId
                Case "insertColumns"
                    Return IsUserAdded
                Case "insertRows"
                    If IsUserAdded Then Return True
                    If InsertRuleColumn = 0 Then Return False
                    Dim rule As String = Nothing
                    Try
                        _workbookView.GetLock()
                        rule = _workbookView.RangeSelection.EntireRow.Cells(0, InsertRuleColumn).Text
                    Catch
                    Finally
                        _workbookView.ReleaseLock()
                    End Try
                    OnGetInsertRule(Me, rule)
                    Select Case CInt(Val(rule))
                        Case InsertRuleRowType.FirstRow, InsertRuleRowType.MiddleRow, InsertRuleRowType.LastRow
                            Return True
                    End Select
            End Select
            Return False
        End Function

        Public Overrides Function Enabled(ByVal args As Object) As Boolean
            Return Enabled()
        End Function

        ''' <summary>
        ''' As many rows (or columns) are inserted as are selected. The display reference of a
        ''' classic table grows by the rows inserted, so the new rows stay in view.
        ''' </summary>
        Public Overrides Sub Execute()
            If Not Enabled() Then Exit Sub
            Try
                _workbookView.GetLock()
                Dim selection As IRange = _workbookView.RangeSelection
                Dim protect As Boolean = _workbookView.ActiveWorksheet.ProtectContents
                _workbookView.ActiveWorksheet.ProtectContents = False
                If _workbookViewCommandId = "insertColumns" Then
                    _workbookView.ActiveCommandManager.Execute(_workbookView.ActiveCommandManager.CreateCommandInsert(selection.EntireColumn, InsertShiftDirection.Right))
                ElseIf IsUserAdded Then
                    _workbookView.ActiveCommandManager.Execute(_workbookView.ActiveCommandManager.CreateCommandInsert(selection.EntireRow, InsertShiftDirection.Down))
                Else
                    Dim inserted As Integer = InsertRows(selection.EntireRow, selection.RowCount, InsertRuleColumn, DuplicateInsertColumn, _workbookView.ActiveWorkbook, False)
                    UpdateDisplayReference(inserted)
                End If
                _workbookView.ActiveWorksheet.ProtectContents = protect
            Catch
            Finally
                _workbookView.ReleaseLock()
            End Try
        End Sub

        Public Overrides Sub Execute(ByVal args As Object)
            Execute()
        End Sub

        Public Overrides Property ID() As String
            Get
                Return _id
            End Get
            Set(ByVal value As String)
                _id = value
            End Set
        End Property

        Public Overrides Function State() As Boolean
            Return False
        End Function

        Public Overrides Function Value() As Object
            Return Nothing
        End Function

        ''' <summary>
        ''' Moves the last row number of the display reference by the given number of rows, as
        ''' DeleteCommand does after a delete.
        ''' </summary>
        Private Sub UpdateDisplayReference(ByVal numberOfRowsChange As Integer)
            Dim displayRef As String = _workbookView.DisplayReference
            Dim i As Integer = Len(displayRef)
            Do While i > 0 AndAlso IsNumeric(Mid(displayRef, i, 1))
                i -= 1
            Loop
            If i > 0 AndAlso i < Len(displayRef) Then
                _workbookView.DisplayReference = Left(displayRef, i) & (Val(Mid(displayRef, i + 1)) + numberOfRowsChange).ToString
            End If
        End Sub

        ''' <summary>
        ''' Inserts rows into the table of a range item, before its last row, so the named range
        ''' grows. The old last row, now the range's last, is where the item's last added row is
        ''' written, so its inputs are cleared. Used when a saved item holds more rows than its range.
        ''' </summary>
        Public Overloads Shared Sub InsertRows(ByVal rangeItem As Renvetro.Tables.RangeItem, ByVal numberOfInsertRows As Integer, ByVal tableDefinition As Renvetro.Tables.Definitions.TableDefinition, ByVal workbook As Workbook)
            Dim range As IRange = workbook.GetRange(rangeItem.ID)
            If range Is Nothing Then Exit Sub
            InsertRows(range.Cells(range.RowCount - 1, 0).EntireRow, numberOfInsertRows, tableDefinition, workbook)
            range = workbook.GetRange(rangeItem.ID)
            For Each cell As IRange In range.Cells(range.RowCount - 1, 0, range.RowCount - 1, range.ColumnCount - 1).Cells
                If Not cell.HasFormula AndAlso Not cell.Locked Then cell.ClearContents()
            Next
        End Sub

        ''' <summary>
        ''' Inserts rows at the given row, with the insert rules of the table definition.
        ''' </summary>
        Public Overloads Shared Sub InsertRows(ByVal range As IRange, ByVal numberOfInsertRows As Integer, ByVal tableDefinition As Renvetro.Tables.Definitions.TableDefinition, ByVal workbook As Workbook)
            Dim classic As Renvetro.Tables.Definitions.ClassicTableDefinition = TryCast(tableDefinition, Renvetro.Tables.Definitions.ClassicTableDefinition)
            If classic Is Nothing Then
                InsertRows(range, numberOfInsertRows, 0, 0, CType(workbook.InternalImplementationObject, SpreadsheetGear.IWorkbook), False)
            Else
                InsertRows(range, numberOfInsertRows, classic.InsertRulesCol, classic.DuplicateInsertCol, CType(workbook.InternalImplementationObject, SpreadsheetGear.IWorkbook), False)
            End If
        End Sub

        ''' <summary>
        ''' Inserts rows forced to the end of the range that holds the given (last) row.
        ''' </summary>
        Public Shared Sub InsertAsLastRowInRange(ByVal range As IRange, ByVal numberOfInsertRows As Integer, ByVal tableDefinition As Renvetro.Tables.Definitions.TableDefinition, ByVal workbook As Workbook)
            Dim classic As Renvetro.Tables.Definitions.ClassicTableDefinition = TryCast(tableDefinition, Renvetro.Tables.Definitions.ClassicTableDefinition)
            If classic Is Nothing Then
                InsertRows(range, numberOfInsertRows, 0, 0, CType(workbook.InternalImplementationObject, SpreadsheetGear.IWorkbook), True)
            Else
                InsertRows(range, numberOfInsertRows, classic.InsertRulesCol, classic.DuplicateInsertCol, CType(workbook.InternalImplementationObject, SpreadsheetGear.IWorkbook), True)
            End If
        End Sub

        ''' <summary>
        ''' Returns the number of rows inserted. The cell of the duplicate-insert column on the
        ''' target row names a workbook name whose cells list the linked blocks.
        ''' </summary>
        Private Overloads Shared Function InsertRows(ByVal range As IRange, ByVal numberOfInsertRows As Integer, ByVal insertRuleColumn As Integer, ByVal duplicateInsertColumn As Integer, ByVal wb As SpreadsheetGear.IWorkbook, ByVal atEnd As Boolean) As Integer
            Try
                wb.WorkbookSet.GetLock()
                Dim duplicateRangeNames As New Collection(Of String)
                If duplicateInsertColumn <> 0 Then
                    Dim name As IName = wb.Names(range.EntireRow.Cells(0, duplicateInsertColumn).Text)
                    If name IsNot Nothing AndAlso name.RefersToRange IsNot Nothing Then
                        For Each cell As IRange In name.RefersToRange.Cells
                            duplicateRangeNames.Add(cell.Text)
                        Next
                    End If
                End If
                Dim helper As New InsertRowsHelper(range, Math.Abs(numberOfInsertRows), insertRuleColumn, duplicateRangeNames, wb)
                helper.InsertAsLastRowInRange = atEnd
                helper.Execute()
                Return helper.RowsInserted
            Finally
                wb.WorkbookSet.ReleaseLock()
            End Try
        End Function
    End Class
End Namespace
