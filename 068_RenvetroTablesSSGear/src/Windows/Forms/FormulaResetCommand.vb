' Resets cells of a named target range back to the formulas stored in a matching named
' formula-reset range, at table, row or cell scope. The constructor maps the command id to a
' prompt and a reset scope. Enabled decides availability from the inherited FormulaResets list
' and, for row and cell scope, from ActionEnabledResetRow. Execute asks the user to confirm and
' then runs PerformReset on the view's selection, resolving each item's TargetRange and
' FormulaResetRange names through the active workbook while it holds the lock. FormulaResetCell
' repeats the cell-scope copy logic as a shared routine that takes any range and reset list
' instead of the view selection.
Imports Renvetro.Tables.Definitions
Imports Renvetro.Tables.Windows.Forms
Imports SSWWF = SpreadsheetGear.Windows.Forms
Imports SSG = SpreadsheetGear
Imports System.Windows.Forms

Namespace Windows.Forms
Public Class FormulaResetCommand
    Inherits Renvetro.Tables.Windows.Forms.FormulaResetCommand

    ''' <summary>
    ''' Command id handed back through the ID property; the constructor does not use it to choose
    ''' behaviour.
    ''' </summary>
    Dim _id As String
    ''' <summary>
    ''' View whose active workbook and selection every reset and enabled check reads, always between
    ''' GetLock and ReleaseLock.
    ''' </summary>
    Dim _workbookView As SSWWF.WorkbookView
    ''' <summary>
    ''' Chooses the prompt text, the reset scope and the Enabled rule; the recognised values are
    ''' formulaResetTable, formulaResetRow and formulaResetCell.
    ''' </summary>
    Dim _workbookViewCommandId As String

    Dim _promptText As String
    Dim _promptTitle As String
    ''' <summary>
    ''' Scope used by PerformReset; an unrecognised command id leaves it at the enum's default,
    ''' ResetTable, and leaves the prompt text and title Nothing.
    ''' </summary>
    Dim _resetType As ResetTypeEnum
    Private Enum ResetTypeEnum
        ResetTable
        ResetRow
        ResetCell
    End Enum

    Private Property ResetType() As ResetTypeEnum
        Get
            Return _resetType
        End Get
        Set(ByVal value As ResetTypeEnum)
            _resetType = value
        End Set
    End Property

    Public Sub New(ByVal id As String, ByVal workbookViewCommandId As String, ByVal workbookview As SSWWF.WorkbookView)
        MyBase.New()

        _id = id
        _workbookViewCommandId = workbookViewCommandId
        _workbookView = workbookview

        Select Case _workbookViewCommandId
            Case "formulaResetTable"
                _promptText = "The Formula Reset command will reset the formulas in this table.  Data in the cells being reset will be lost and replaced with formulas.  Continue?"
                _promptTitle = "Formula Reset"
                ResetType = ResetTypeEnum.ResetTable
            Case "formulaResetRow"
                _promptText = "The Formula Reset Row command will reset the formulas for the current row.  Data in the cells being reset will be lost and replaced with formulas.  Continue?"
                _promptTitle = "Formula Reset Row"
                ResetType = ResetTypeEnum.ResetRow
            Case "formulaResetCell"
                _promptText = "The Formula Reset Cell command will reset the formulas for the current cell.  Data in the cell being reset will be lost and replaced with a formula.  Continue?"
                _promptTitle = "Formula Reset Cell"
                ResetType = ResetTypeEnum.ResetCell
        End Select

    End Sub

    Public Overloads Overrides Function Enabled() As Boolean
        ' Without a reset list nothing can be reset, so every command id is disabled.
        If FormulaResets Is Nothing Then Return False
        'enabled when the workbook has formula resets 

        Dim result As Boolean = False

        Select Case _workbookViewCommandId
            Case "formulaResetTable"
                ' Table scope only needs at least one reset item; the selection does not matter.
                Return FormulaResets.Count > 0

            Case "formulaResetRow", "formulaResetCell"
                ' Row and cell scope need a single-row selection that touches some item's target
                ' range.
                Return ActionEnabledResetRow()
        End Select

        ' Reached only for an id outside the three known ones, so the result is False.
        Return result
    End Function

    Public Overloads Overrides Function Enabled(ByVal args As Object) As Boolean

    End Function

    Public Overloads Overrides Sub Execute()
        ' Only OK runs the reset; Cancel or closing the box leaves the sheet untouched.
        If MsgBox(_promptText, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, _promptTitle) = MsgBoxResult.Ok Then
            PerformReset()
        End If
    End Sub

    Public Overloads Overrides Sub Execute(ByVal args As Object)
        ' The argument is ignored; this behaves exactly like the parameterless Execute.
        Execute()
    End Sub

    Public Overloads Overrides Property ID() As String
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Overloads Overrides Function State() As Boolean

    End Function

    Public Overloads Overrides Function Value() As Object

    End Function

#Region " ActionEnabled "
    'function to determine if a reset row is enabled for the selected range
    Private Function ActionEnabledResetRow() As Boolean
        ' Stays False unless some item qualifies, and also when taking the lock or reading the
        ' selection throws.
        Dim result As Boolean = False

        Try
            ' The lock guards reads of the workbook and the selection; the Finally releases it on
            ' every path.
            _workbookView.GetLock()
            'this only works if there is one row in the selection 
            If _workbookView.RangeSelection.RowCount = 1 Then
                'check for reset ranges that intersect with the current selection 
                For Each fr As FormulaResetItem In FormulaResets
                    ' Per-item Try: a name that cannot be resolved or intersected skips only that
                    ' item, and the search goes on.
                    Try
                        'get the range of using the target range if it intersects with the current selection, then the reset is enabled.... 
                        Dim location As SSG.IRange = _workbookView.ActiveWorkbook.Names(fr.TargetRange).RefersToRange
                        ' Intersect yields Nothing when the two ranges share no cell. Example: a
                        ' selection on row 8 and a target spanning rows 5 to 12 intersect, so the
                        ' row command is enabled.
                        Dim irange As SSG.IRange = _workbookView.RangeSelection.Intersect(location)

                        If Not (irange Is Nothing) Then
                            result = True
                        End If

                    Catch ex As Exception

                    End Try
                Next
            End If

        Catch ex As Exception
        Finally
            _workbookView.ReleaseLock()
        End Try

        Return result
    End Function
#End Region

#Region " Perform Reset "
    'on select, reset the formulas for the selected cell(s)
    Private Sub PerformReset()
        ' Selection snapshot; its top-left row and column anchor the offsets rr and cc.
        Dim r As SSG.IRange = _workbookView.RangeSelection
        Dim enabled As Boolean
        ' One Try covers the whole loop, so an exception from any item stops the remaining items
        ' and the error is shown to the user. The lock is still released.
        Try
            _workbookView.GetLock()

            ' Every item is tested against the selection; table scope may reset several tables,
            ' while the narrower scopes stop after the first hit.
            For Each fr As FormulaResetItem In FormulaResets
                enabled = False

                'check the range ... is the reset or a row or cell within the reset 
                Dim targetRange As SSG.IRange = _workbookView.ActiveWorkbook.Names(fr.TargetRange).RefersToRange
                Dim i As SSG.IRange = _workbookView.RangeSelection.Intersect(targetRange)

                If Not (i Is Nothing) Then
                    enabled = True
                End If

                'do the reset 
                If enabled = True Then
                    Dim cc As Long
                    Dim rr As Long

                    Dim rrout As SSG.IRange = targetRange
                    Dim rrt As SSG.IRange = targetRange

                    ' rr and cc are the selection's offsets inside the target. Example: a target
                    ' whose top-left is row 5, column 2 and a selection at row 8, column 4 give rr
                    ' = 3 and cc = 2.
                    rr = r.Row - rrt.Row
                    cc = r.Column - rrt.Column

                    Select Case ResetType
                        ' Row scope uses the target's first column over the selected rows, e.g. a
                        ' two-row selection at rr = 3 covers target rows 3 and 4; table scope
                        ' keeps the whole target.
                        Case ResetTypeEnum.ResetRow
                            ' rrOUT is now set to the current row 
                            rrout = rrout.Cells(CInt(rr), 0, CInt(rr + r.RowCount - 1), 0)
                        Case ResetTypeEnum.ResetCell
                            ' Cell scope writes only to the selection's top-left cell.
                            rrout = r.Cells(0, 0, 0, 0)
                    End Select

                    ' Source range holding the formulas to restore for this item.
                    Dim rrRef As SSG.IRange = _workbookView.ActiveWorkbook.Names(fr.FormulaResetRange).RefersToRange
                    ' A source range with more than one area is not reset.
                    If rrRef.AreaCount = 1 Then
                        ' Same width as the target and not row scope: source and target line up
                        ' column for column, so the offsets carry over directly.
                        If rrRef.ColumnCount = targetRange.ColumnCount And ResetType <> ResetTypeEnum.ResetRow Then
                            'simple paste ... 
                            If ResetType <> ResetTypeEnum.ResetTable Then
                                ' Cells is relative to the source's top-left, so this is the
                                ' source cell in row rr of its first column; cell scope then moves
                                ' cc columns right. With rr = 3 and cc = 2 this picks the source's
                                ' fourth row, third column.
                                rrRef = rrRef.Cells(CInt(rr), 0, CInt(rr), 0)
                                If ResetType = ResetTypeEnum.ResetCell Then
                                    rrRef = rrRef.Cells(0, CInt(cc), 0, CInt(cc))
                                End If
                            End If

                            ' The copy happens only when the heights match: the full source
                            ' against the full target for table scope, or one row against one row
                            ' otherwise.
                            If rrRef.RowCount = rrout.RowCount Then
                                rrRef.Copy(rrout, SSG.PasteType.Formulas, SSG.PasteOperation.None, False, False)
                            End If
                        Else
                            ' A one-row source reaches this branch when it is narrower or wider
                            ' than the target, or under row scope at any width.
                            If rrRef.RowCount = 1 Then 'the formula reset is for a single formula perhaps 
                                ' A one-cell source is pasted as formulas over the whole
                                ' selection, whatever the scope.
                                If rrRef.ColumnCount = 1 And rrRef.RowCount = 1 Then
                                    'single cell containing the target range....
                                    rrRef.Copy(r, SSG.PasteType.Formulas, SSG.PasteOperation.None, False, False)
                                ElseIf rrRef.Column >= targetRange.Column And rrRef.Column + (rrRef.ColumnCount - 1) <= targetRange.Column + (targetRange.ColumnCount - 1) Then
                                    'paste in the specified reset 
                                    Select Case ResetType
                                        ' The source's columns lie inside the target's columns.
                                        ' For table scope the destination is the target's rows
                                        ' under the source's columns.
                                        Case ResetTypeEnum.ResetTable
                                            rrout = rrRef.Worksheet.Cells(rrout.Row, rrRef.Column, rrout.Row + rrout.RowCount - 1, rrRef.Column + rrRef.ColumnCount - 1)
                                        ' Row scope uses the selection's first row under the
                                        ' source's columns.
                                        Case ResetTypeEnum.ResetRow
                                            rrout = rrRef.Worksheet.Cells(rrout.Row, rrRef.Column, rrout.Row, rrRef.Column + rrRef.ColumnCount - 1)
                                        ' Cell scope narrows the source instead, to the
                                        ' selection's columns on the source row; if that has no
                                        ' formula, the whole reset ends at once and the Finally
                                        ' still releases the lock.
                                        Case ResetTypeEnum.ResetCell
                                            rrRef = rrRef.Worksheet.Cells(rrRef.Row, rrout.Column, rrRef.Row, rrout.Column + rrout.ColumnCount - 1)
                                            If rrRef.HasFormula = False Then Exit Sub
                                    End Select
                                    ' Pastes formulas only, with no paste operation and with
                                    ' skip-blanks and transpose both off.
                                    rrRef.Copy(rrout, SSG.PasteType.Formulas, SSG.PasteOperation.None, False, False)

                                ElseIf ResetType = ResetTypeEnum.ResetRow Then
                                    'reset for single row ... and the reset range is not within the target range
                                    Dim xColDif As Integer = (targetRange.ColumnCount - rrRef.ColumnCount)
                                    ' The source is narrower than the target and not within its
                                    ' columns, so it is aligned to the target's right edge.
                                    ' Example: a target 10 columns wide from column 2 and a source
                                    ' 4 wide give xColDif = 6 and a destination of columns 8 to 11
                                    ' on the selection's row.
                                    cc -= xColDif
                                    rrout = r.Worksheet.Cells(r.Row, targetRange.Column + xColDif, r.Row, targetRange.Column + targetRange.ColumnCount - 1)
                                    ' The source is read on the same worksheet row number as the
                                    ' selection, across its own columns.
                                    rrRef = rrRef.Worksheet.Cells(rrout.Row, rrRef.Column, rrout.Row, rrRef.Column + rrRef.ColumnCount - 1)
                                    rrRef.Copy(rrout, SSG.PasteType.Formulas, SSG.PasteOperation.None, False, False)
                                End If
                            Else
                                ' A multi-row source whose width differs from the target, or any
                                ' multi-row source under row scope; it too is right-aligned to the
                                ' target.
                                If rrRef.RowCount > 1 Then
                                    Dim xColDif As Integer = (targetRange.ColumnCount - rrRef.ColumnCount)
                                    ' Shifts the column offset into source coordinates. Example: a
                                    ' target from column 2 with 10 columns, a source 4 wide and a
                                    ' selection at column 9 give cc = 7 and xColDif = 6, so cc
                                    ' becomes 1, the source's second column.
                                    cc -= xColDif

                                    Select Case ResetType
                                        Case ResetTypeEnum.ResetTable
                                            ' Table scope covers all target rows in the right-most
                                            ' columns and is pasted from the whole source.
                                            rrout = r.Worksheet.Cells(targetRange.Row, targetRange.Column + xColDif, targetRange.Row + targetRange.RowCount - 1, targetRange.Column + targetRange.ColumnCount - 1)
                                        Case ResetTypeEnum.ResetRow
                                            rrout = r.Worksheet.Cells(r.Row, targetRange.Column + xColDif, r.Row, targetRange.Column + targetRange.ColumnCount - 1)
                                        Case ResetTypeEnum.ResetCell
                                            ' Cell scope pastes a single source cell into the
                                            ' whole selection.
                                            rrout = r
                                    End Select

                                    Select Case ResetType
                                        Case ResetTypeEnum.ResetRow
                                            ' Row scope takes the source row with the selection's
                                            ' row number, not an offset into the source.
                                            rrRef = rrRef.Worksheet.Cells(rrout.Row, rrRef.Column, rrout.Row, rrRef.Column + rrRef.ColumnCount - 1)
                                        Case ResetTypeEnum.ResetCell
                                            ' Cell scope takes the single source cell on the
                                            ' selection's row number at the shifted offset cc.
                                            rrRef = rrRef.Worksheet.Cells(rrout.Row, CInt(rrRef.Column + cc), rrout.Row, CInt(rrRef.Column + cc))
                                    End Select

                                    rrRef.Copy(rrout, SSG.PasteType.Formulas, SSG.PasteOperation.None, False, False)
                                End If
                            End If
                        End If
                    End If
                End If

                If ResetType <> ResetTypeEnum.ResetTable Then
                    ' Row and cell scope stop after the first item whose target touches the
                    ' selection.
                    If enabled = True Then Exit Sub 'one is enough
                End If
            Next

        Catch ex As Exception
            ' Any failure stops the remaining items and is shown under the command's title.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, _promptTitle)
        Finally
            _workbookView.ReleaseLock()
        End Try

    End Sub

#End Region

#Region " FormulaResetCell "
    ''' <summary>
    ''' extracted reset logic to use as a shareable function
    ''' </summary>
    ''' <param name="range"></param>
    ''' <param name="formulaResets"></param>
    ''' <remarks></remarks>
    Public Shared Sub FormulaResetCell(ByVal range As SSG.IRange, ByVal formulaResets As FormulaResets)
        ' The lock is taken on the range's workbook set, so the caller does not need a view.
        Dim workbook As SSG.IWorkbook = range.Worksheet.Workbook
        Dim r As SSG.IRange = range

        ' The scope is fixed at cell, so this follows the cell-scope paths of PerformReset with
        ' range in place of the selection.
        Dim resetType As ResetTypeEnum = ResetTypeEnum.ResetCell
        Dim enabled As Boolean

        ' Exceptions are swallowed without a message; the Finally still releases the workbook set
        ' lock.
        Try
            workbook.WorkbookSet.GetLock()

            For Each fr As FormulaResetItem In formulaResets
                enabled = False

                'check the range ... is the reset or a row or cell within the reset 
                Dim targetRange As SSG.IRange = workbook.Names(fr.TargetRange).RefersToRange
                ' Intersecting with the passed range decides which items apply.
                Dim i As SSG.IRange = r.Intersect(targetRange)

                If Not (i Is Nothing) Then
                    enabled = True
                End If

                'do the reset 
                If enabled = True Then
                    Dim cc As Long
                    Dim rr As Long

                    Dim rrout As SSG.IRange = targetRange
                    Dim rrt As SSG.IRange = targetRange

                    rr = r.Row - rrt.Row
                    cc = r.Column - rrt.Column

                    Select Case resetType
                        Case ResetTypeEnum.ResetRow
                            ' rrOUT is now set to the current row 
                            rrout = rrout.Cells(CInt(rr), 0, CInt(rr + r.RowCount - 1), 0)
                        Case ResetTypeEnum.ResetCell
                            rrout = r.Cells(0, 0, 0, 0)
                    End Select

                    Dim rrRef As SSG.IRange = workbook.Names(fr.FormulaResetRange).RefersToRange
                    If rrRef.AreaCount = 1 Then
                        ' For a same-width source, the source cell at offsets rr and cc is copied
                        ' to the range's top-left cell.
                        If rrRef.ColumnCount = targetRange.ColumnCount Then
                            'simple paste ...  
                            If resetType <> ResetTypeEnum.ResetTable Then
                                rrRef = rrRef.Cells(CInt(rr), 0, CInt(rr), 0)
                                If resetType = ResetTypeEnum.ResetCell Then
                                    rrRef = rrRef.Cells(0, CInt(cc), 0, CInt(cc))
                                End If
                            End If

                            If rrRef.RowCount = rrout.RowCount Then
                                rrRef.Copy(rrout, SSG.PasteType.Formulas, SSG.PasteOperation.None, False, False)
                            End If
                        Else
                            If rrRef.RowCount = 1 Then 'the formula reset is for a single formula perhaps 
                                If rrRef.ColumnCount = 1 And rrRef.RowCount = 1 Then
                                    'single cell containing the target range....
                                    rrRef.Copy(r, SSG.PasteType.Formulas, SSG.PasteOperation.None, False, False)
                                ElseIf rrRef.Column >= targetRange.Column And rrRef.Column + (rrRef.ColumnCount - 1) <= targetRange.Column + (targetRange.ColumnCount - 1) Then
                                    'paste in the specified reset 
                                    Select Case resetType
                                        Case ResetTypeEnum.ResetTable
                                            rrout = rrRef.Worksheet.Cells(rrout.Row, rrRef.Column, rrout.Row + rrout.Row - 1, rrRef.Column + rrRef.ColumnCount - 1)
                                        Case ResetTypeEnum.ResetRow
                                            rrout = rrRef.Worksheet.Cells(rrout.Row, rrRef.Column, rrout.Row, rrRef.Column + rrRef.ColumnCount - 1)
                                        Case ResetTypeEnum.ResetCell
                                            rrRef = rrRef.Worksheet.Cells(rrRef.Row, rrout.Column, rrRef.Row, rrout.Column + rrout.ColumnCount - 1)
                                            ' A source cell without a formula ends the routine for
                                            ' all remaining items.
                                            If rrRef.HasFormula = False Then Exit Sub
                                    End Select
                                    rrRef.Copy(rrout, SSG.PasteType.Formulas, SSG.PasteOperation.None, False, False)
                                End If
                            Else
                                If rrRef.RowCount > 1 Then
                                    Dim xColDif As Integer = (targetRange.ColumnCount - rrRef.ColumnCount)
                                    cc -= xColDif

                                    Select Case resetType
                                        Case ResetTypeEnum.ResetTable
                                            rrout = r.Worksheet.Cells(targetRange.Row, targetRange.Column + xColDif, targetRange.Row + targetRange.RowCount - 1, targetRange.Column + targetRange.ColumnCount - 1)
                                        Case ResetTypeEnum.ResetRow
                                            rrout = r.Worksheet.Cells(r.Row, targetRange.Column + xColDif, r.Row, targetRange.Column + targetRange.ColumnCount - 1)
                                        Case ResetTypeEnum.ResetCell
                                            rrout = r
                                    End Select

                                    Select Case resetType
                                        Case ResetTypeEnum.ResetRow
                                            rrRef = rrRef.Worksheet.Cells(rrout.Row, rrRef.Column, rrout.Row, rrRef.Column + rrRef.ColumnCount - 1)
                                        Case ResetTypeEnum.ResetCell
                                            ' Source cell on the range's row at column offset cc,
                                            ' after the source has been right-aligned to the
                                            ' target.
                                            rrRef = rrRef.Worksheet.Cells(rrout.Row, CInt(rrRef.Column + cc), rrout.Row, CInt(rrRef.Column + cc))
                                    End Select

                                    rrRef.Copy(rrout, SSG.PasteType.Formulas, SSG.PasteOperation.None, False, False)
                                End If
                            End If
                        End If
                    End If
                End If

                If resetType <> ResetTypeEnum.ResetTable Then
                    ' Stops after the first matching item.
                    If enabled = True Then Exit Sub 'one is enough
                End If
            Next

        Catch ex As Exception

        Finally
            workbook.WorkbookSet.ReleaseLock()
        End Try
    End Sub

#End Region

End Class
End Namespace
