' Wraps a workbook view's column or row delete as a command object, and chooses between a plain
' SpreadsheetGear delete command and a table-aware path that also removes linked duplicate rows.
' Enabled decides availability from IsUserAdded and, for row deletes, from the insert-rule column
' of each selected row. Execute checks Enabled again, holds the view lock, turns off sheet content
' protection for the delete and restores it afterwards. After an instance row delete that is not
' user-added, the view's display reference is moved up by the number of rows removed. The shared
' DeleteRows overloads run the same duplicate-aware delete on a workbook without a view, under the
' workbook set lock, and leave any display reference alone.
Imports SpreadsheetGear
Imports System.Collections.ObjectModel

Namespace Windows.Forms

    Public Class DeleteCommand
        Inherits Renvetro.Tables.Windows.Forms.DeleteCommand

        Private _id As String
        ''' <summary>
        ''' Selects the behaviour in Enabled, Execute and CreateSpreadsheetGearCommand:
        ''' "deleteColumns" or "deleteRows"; any other text matches no case, so no delete command is
        ''' built.
        ''' </summary>
        Private _workbookViewCommandId As String
        Private _workbookView As SpreadsheetGear.Windows.Forms.WorkbookView
        Private _showUI As Boolean = False
        Private _value As Object

        Public Sub New(ByVal id As String, ByVal workbookViewCommandId As String, ByVal workbookview As SpreadsheetGear.Windows.Forms.WorkbookView)
            _id = id
            _workbookViewCommandId = workbookViewCommandId
            _workbookView = workbookview
        End Sub

        ''' <summary>
        ''' User-added commands are always enabled. Otherwise a row delete needs a nonzero
        ''' InsertRuleColumn and every selected row showing the text "3" in that column. For
        ''' example, rows showing "3", "3", "1" stop the loop at the third row and give False.
        ''' </summary>
        Public Overrides Function Enabled() As Boolean
            If IsUserAdded Then Return True
            Select Case _workbookViewCommandId
                ' Reached only when IsUserAdded is False, so a column delete is enabled only for
                ' user-added commands.
                Case "deleteColumns"
                    Return Me.IsUserAdded
                Case "deleteRows"
                    If InsertRuleColumn = 0 Then Return False
                    Dim enableDeletion As Boolean = False
                    Try
                        ' The lock guards the selection read and is released in Finally even when
                        ' reading a cell throws.
                        _workbookView.GetLock()
                        Dim rng As SpreadsheetGear.IRange = _workbookView.RangeSelection.EntireRow
                        For Each cell As SpreadsheetGear.IRange In rng.Rows
                            ' Cells(0, n) is zero-based from the start of the entire row, so
                            ' InsertRuleColumn 4 reads column E of each selected row.
                            Select Case cell.Cells(0, Me.InsertRuleColumn).Text
                                Case "3"
                                    enableDeletion = True
                                Case Else
                                    enableDeletion = False
                                    Exit For
                            End Select
                        Next
                    Catch
                    Finally
                        _workbookView.ReleaseLock()
                    End Try

                    Return enableDeletion
            End Select
        End Function


        Public Overrides Sub Execute()
            If Enabled() Then
                ' Nullable so that Finally restores protection only if the current state was read;
                ' if GetLock or the read fails, protection is left as it was.
                Dim ProtectContentsCurrentState As Boolean? = Nothing
                Try
                    _workbookView.GetLock()
                    ProtectContentsCurrentState = _workbookView.ActiveWorksheet.ProtectContents
                    ' Protection is lifted so the delete can change a protected sheet; Finally
                    ' puts the saved value back.
                    _workbookView.ActiveWorksheet.ProtectContents = False
                    Dim command As SpreadsheetGear.Windows.Forms.Command = CreateSpreadsheetGearCommand()
                    Dim rowsdeleted As Integer
                    If command IsNot Nothing Then
                        Select Case _workbookViewCommandId
                            Case "deleteColumns"
                                _workbookView.ActiveCommandManager.Execute(command)
                            Case "deleteRows"
                                ' User-added tables use the plain library delete and leave the
                                ' display reference as it is.
                                If IsUserAdded Then
                                    _workbookView.ActiveCommandManager.Execute(command)
                                Else
                                    If Me.DuplicateInsertColumn = 0 Then
                                        ' The row count is taken before the command runs, and the
                                        ' display reference is then moved up by that many rows.
                                        rowsdeleted = _workbookView.RangeSelection.RowCount
                                        _workbookView.ActiveCommandManager.Execute(command)
                                        UpdateDisplayReference(rowsdeleted * -1)
                                    Else
                                        ' Linked duplicate rows exist, so the delete is done
                                        ' directly on the range instead of through the command
                                        ' manager.
                                        DeleteDuplicateRows(_workbookView.RangeSelection)
                                    End If

                                End If

                        End Select
                    End If
                Catch ex As Exception

                Finally
                    If ProtectContentsCurrentState.HasValue Then _workbookView.ActiveWorksheet.ProtectContents = ProtectContentsCurrentState.Value
                    _workbookView.ReleaseLock()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' The argument is ignored; this is the same as the parameterless Execute.
        ''' </summary>
        Public Overloads Overrides Sub Execute(ByVal args As Object)
            Execute()
        End Sub

        Public Overrides Property ID() As String
            Get
                ID = _id
            End Get
            Set(ByVal value As String)
                _id = value
            End Set
        End Property


        ''' <summary>
        ''' The command never reports a toggled state.
        ''' </summary>
        Public Overrides Function State() As Boolean
            Return False
        End Function

        Public Overrides Function Value() As Object
            Return _value
        End Function

        ''' <summary>
        ''' Creates the SpreadsheetGear.Windows.Forms.Command that performs the delete in the workbook.
        ''' </summary>
        Private Function CreateSpreadsheetGearCommand() As SpreadsheetGear.Windows.Forms.Command
            ' Stays Nothing when the command id matches neither case or creation throws, and
            ' Execute then deletes nothing.
            CreateSpreadsheetGearCommand = Nothing
            Try
                _workbookView.GetLock()
                Select Case _workbookViewCommandId
                    Case "deleteColumns"
                        ' Whole columns are removed with cells shifted left; the row case removes
                        ' whole rows with cells shifted up.
                        CreateSpreadsheetGearCommand = _workbookView.ActiveCommandManager.CreateCommandDelete(_workbookView.RangeSelection.EntireColumn, DeleteShiftDirection.Left)
                    Case "deleteRows"
                        CreateSpreadsheetGearCommand = _workbookView.ActiveCommandManager.CreateCommandDelete(_workbookView.RangeSelection.EntireRow, DeleteShiftDirection.Up)
                End Select
            Catch ex As Exception
            Finally
                _workbookView.ReleaseLock()
            End Try
        End Function


        Public Overrides Function Enabled(ByVal args As Object) As Boolean
        End Function

        Public Property ProtectContents() As Boolean
            Get
                ' Reports True while the workbook view has no Tag.
                Return _workbookView.Tag Is Nothing
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        ''' <summary>
        ''' When rows are deleted a correction needs made to the cell ID that the user initially entered before the delete.
        ''' </summary>
        ''' <param name="NumberOfRowsChange">Number of rows to add or subtract from displayed ID</param>
        Private Sub UpdateDisplayReference(ByVal NumberOfRowsChange As Integer)
            ' Scans from the right for the last non-digit character, treats the digits after it as
            ' the row number, adds the change and rebuilds the text. For example "B12" with -3
            ' stops at "B", reads 12, and gives "B9"; "$B$12" gives "$B$9". A reference made only
            ' of digits, or an empty one, is left unchanged.
            Dim displayRef As String = _workbookView.DisplayReference
            Dim strLength As Integer
            strLength = Len(displayRef)
            Dim i As Integer
            For i = strLength To 1 Step -1
                If Not IsNumeric(Mid(displayRef, i, 1)) Then
                    Dim rowNumber As Integer = Val(Microsoft.VisualBasic.Right(displayRef, (strLength - i))) + NumberOfRowsChange
                    ' strLength - (strLength - i) is just i, so this keeps everything up to and
                    ' including the non-digit.
                    displayRef = Microsoft.VisualBasic.Left(displayRef, (strLength - (strLength - i))) + rowNumber.ToString
                    _workbookView.DisplayReference = displayRef
                    Exit For
                End If
            Next
        End Sub


        ''' <summary>
        ''' Looks up a workbook name stored in the duplicate-insert column of the first selected row
        ''' and collects the text of every cell in that named range. If any values are found,
        ''' DeleteRowsHelper deletes the rows and reports how many went; if not, the selected rows
        ''' alone are deleted. In both cases the display reference is moved up by the rows removed.
        ''' </summary>
        Public Sub DeleteDuplicateRows(ByVal range As SpreadsheetGear.IRange)
            ' Counted before widening to entire rows; widening keeps the same number of rows.
            Dim rowsCount As Integer = range.Rows.Count
            Dim valuesToDelete As New Collection(Of String)
            range = range.EntireRow
            ' Only the first row's cell is read, so the whole selection uses one name.
            Dim duplicateInsertRangeName As String = range.Cells(0, Me.DuplicateInsertColumn).Text

            If duplicateInsertRangeName IsNot Nothing Then
                Dim nameGet As SpreadsheetGear.IName
                ' A name that is not defined gives Nothing, and then the plain delete below is
                ' used.
                nameGet = _workbookView.ActiveWorkbook.Names(duplicateInsertRangeName)

                If nameGet IsNot Nothing Then
                    Dim name As SpreadsheetGear.IRange
                    name = nameGet.RefersToRange
                    Dim v As SpreadsheetGear.IRange
                    For Each v In name.Cells
                        ' Values are kept in the named range's cell order, duplicates included.
                        valuesToDelete.Add(v.Text)
                    Next
                    name = Nothing
                End If
            End If
            Dim helper As DeleteRowsHelper = Nothing
            If valuesToDelete.Count > 0 Then
                helper = New DeleteRowsHelper(range, rowsCount, Me.InsertRuleColumn, valuesToDelete, _workbookView.ActiveWorkbook)
                helper.Execute()
                UpdateDisplayReference(helper.RowsDeleted * -1)
            Else
                ' Without linked values, only the selected rows are deleted, shifted up, and the
                ' display reference moves by the selection's row count.
                range.Delete(DeleteShiftDirection.Up)
                UpdateDisplayReference(rowsCount * -1)
            End If
        End Sub

        ''' <summary>
        ''' Shared variant that works on a table given by its range item. Unlike the instance path,
        ''' it does not adjust the display reference. tableDefinition must be a
        ''' ClassicTableDefinition; any other type fails at the cast, and the exception is passed
        ''' on to the caller.
        ''' </summary>
        Public Overloads Shared Sub DeleteRows(ByVal rangeItem As Renvetro.Tables.RangeItem, ByVal numberRowsToDelete As Integer, ByVal tableDefinition As Renvetro.Tables.Definitions.TableDefinition, ByVal workbook As Workbook)
            ' The range item's ID is resolved through the workbook wrapper, and the underlying
            ' IWorkbook supplies the names and the lock.
            Dim rng As SpreadsheetGear.IRange = workbook.GetRange(rangeItem.ID)
            Dim wb As SpreadsheetGear.IWorkbook = CType(workbook.InternalImplementationObject, SpreadsheetGear.IWorkbook)
            Try
                ' No view exists here, so the workbook set lock is held for the whole delete and
                ' released in Finally.
                wb.WorkbookSet.GetLock()
                Dim valuesToDelete As New Collection(Of String)
                rng = rng.EntireRow
                Dim duplicateInsertRangeName As String = Nothing
                ' A DuplicateInsertCol of 0 skips the name lookup, so only the insert-rule column
                ' drives the helper.
                If CType(tableDefinition, Renvetro.Tables.Definitions.ClassicTableDefinition).DuplicateInsertCol <> 0 Then
                    duplicateInsertRangeName = rng.Cells(0, CType(tableDefinition, Renvetro.Tables.Definitions.ClassicTableDefinition).DuplicateInsertCol).Text
                End If
                If duplicateInsertRangeName IsNot Nothing Then
                    Dim nameGet As SpreadsheetGear.IName
                    nameGet = wb.Names(duplicateInsertRangeName)

                    If nameGet IsNot Nothing Then
                        Dim name As SpreadsheetGear.IRange
                        name = nameGet.RefersToRange
                        Dim v As SpreadsheetGear.IRange
                        For Each v In name.Cells
                            valuesToDelete.Add(v.Text)
                        Next
                        name = Nothing
                    End If
                End If
                Dim helper As DeleteRowsHelper = Nothing
                If valuesToDelete.Count > 0 Then
                    ' With linked values, the helper also receives the values and the workbook so
                    ' it can find the matching rows.
                    helper = New DeleteRowsHelper(rng, numberRowsToDelete, CType(tableDefinition, Renvetro.Tables.Definitions.ClassicTableDefinition).InsertRulesCol, valuesToDelete, wb)
                    helper.Execute()
                Else
                    ' Unlike the instance path, the helper runs even without linked values, using
                    ' only the row count and the insert-rule column.
                    helper = New DeleteRowsHelper(rng, numberRowsToDelete, CType(tableDefinition, Renvetro.Tables.Definitions.ClassicTableDefinition).InsertRulesCol)
                    helper.Execute()
                End If
            Catch
                ' The exception is passed on unchanged once Finally has released the lock.
                Throw
            Finally
                wb.WorkbookSet.ReleaseLock()
            End Try
        End Sub

        ''' <summary>
        ''' Same as the range-item overload, but takes the range directly.
        ''' </summary>
        Public Overloads Shared Sub DeleteRows(ByVal range As SpreadsheetGear.IRange, ByVal numberRowsToDelete As Integer, ByVal tableDefinition As Renvetro.Tables.Definitions.TableDefinition, ByVal workbook As Workbook)
            Dim wb As SpreadsheetGear.IWorkbook = CType(workbook.InternalImplementationObject, SpreadsheetGear.IWorkbook)
            Try
                wb.WorkbookSet.GetLock()
                ' The count is made positive, so -2 and 2 both delete two rows.
                numberRowsToDelete = Math.Abs(numberRowsToDelete)
                Dim insertRulesCol As Integer = 0
                Dim valuesToDelete As New Collection(Of String)
                range = range.EntireRow
                Dim duplicateInsertRangeName As String = Nothing
                If CType(tableDefinition, Renvetro.Tables.Definitions.ClassicTableDefinition).DuplicateInsertCol <> 0 Then
                    duplicateInsertRangeName = range.Cells(0, CType(tableDefinition, Renvetro.Tables.Definitions.ClassicTableDefinition).DuplicateInsertCol).Text
                End If
                If duplicateInsertRangeName IsNot Nothing Then
                    Dim nameGet As SpreadsheetGear.IName
                    nameGet = wb.Names(duplicateInsertRangeName)

                    If nameGet IsNot Nothing Then
                        Dim name As SpreadsheetGear.IRange
                        name = nameGet.RefersToRange
                        Dim v As SpreadsheetGear.IRange
                        For Each v In name.Cells
                            valuesToDelete.Add(v.Text)
                        Next
                        name = Nothing
                    End If
                End If
                Dim helper As DeleteRowsHelper = Nothing
                If valuesToDelete.Count > 0 Then
                    helper = New DeleteRowsHelper(range, numberRowsToDelete, CType(tableDefinition, Renvetro.Tables.Definitions.ClassicTableDefinition).InsertRulesCol, valuesToDelete, wb)
                    helper.Execute()
                Else
                    helper = New DeleteRowsHelper(range, numberRowsToDelete, CType(tableDefinition, Renvetro.Tables.Definitions.ClassicTableDefinition).InsertRulesCol)
                    helper.Execute()
                End If
            Catch
                Throw
            Finally
                wb.WorkbookSet.ReleaseLock()
            End Try
        End Sub
    End Class
End Namespace
