Imports Renvetro.Tables.Windows
Imports Renvetro.Tables.Windows.Forms
Imports Renvetro.Tables.SheetClasses
Imports Renvetro.Tables.SpreadsheetEngine
Imports Renvetro.Tables.ExtensionMethods

''' <summary>
''' Inserts a block of rows into an input sheet by copying the row above down, resetting numeric
''' input cells to zero and writing insert-rule markers. When duplicate range names are given,
''' the same insert is repeated at the same relative row in each named block.
''' </summary>
Public Class InsertRowsHelper
    Dim _numberofRows As String
    Dim _targetRange As SpreadsheetGear.IRange
    Dim _duplicateRangeNames As System.Collections.ObjectModel.Collection(Of String)
    Dim _insertRuleColumn As Integer
    Dim _numberOfInsertRows As Integer
    Dim _firstRowFlag As Boolean = False
    Dim _moveNRowsDownHack As Boolean = False
    Dim _moveNRowsDown As Integer = 0
    Dim _rowsInserted As Integer
    Private _workbook As SpreadsheetGear.IWorkbook
    ''' <summary>
    ''' Added to get past a issue with IB App - and the requirement to insert into a single (forced) last available row
    ''' in a range.
    ''' </summary>
    Public InsertAsLastRowInRange As Boolean = False
    Private _usesDuplicateRanges As Object = False 'Bool
    ''' <summary>
    ''' Returns the # of rows inserted as a result of the call to the Execute method.  This is important b/c
    ''' the InsertRowsHelper may automatically adjust the # of rows to insert based on 'insert rule' information 
    ''' in the 'range'.
    ''' </summary>
    Public Property RowsInserted As Integer
        Get
            Return _rowsInserted
        End Get
        Set(ByVal value As Integer)
            _rowsInserted = value
        End Set
    End Property
    ''' <summary>
    ''' An insertRuleColumn of 0 means there is no rule column, and column 0 is where "Inserted
    ''' Row" is written. The rule value is read from that column of the target row, and Val
    ''' reads blank or non-numeric text as 0.
    ''' </summary>
    Sub New(ByVal targetRange As SpreadsheetGear.IRange, ByVal numberOfInsertRows As Integer, ByVal insertRuleColumn As Integer)
        If targetRange IsNot Nothing Then
            _targetRange = targetRange
            ' Determine if the "insert rule" column value to determine whether the first row needs to be handled differently 
            ' when inserting.
            _insertRuleColumn = insertRuleColumn
            _numberOfInsertRows = numberOfInsertRows
            If _insertRuleColumn <> 0 Then
                Dim aValue As Double = Val(targetRange.EntireRow.Cells(0, insertRuleColumn).Value)
                If aValue = 0 Then
                    ' This is a transition case where a value in the 1st row hasn't been written yet.  This is because
                    ' for some input spreadsheets, the "insert rule" information WAS in the 1st row of each repeated
                    ' block of input.  Under new logic, the 1st row contains a sum formula and will follow the rules of 
                    ' being the start row of the worksheet - which should mean that the value will be written as soon
                    ' as the 1st insert is done on the start row.
                    '
                    ' At this time of the 1st insert, this problem is a sort of 'chicken and egg' problem since
                    ' no row except possibly the start row contains a value (aside from blank) - so our logic here settles
                    ' on using the value in the next subsequent row 'below' the start row that contains a value as the
                    ' 'value' of the insert rule information ('Scan' rows - above or below the target range row to determine
                    ' if the value there has a 'value' - for the purposes of treating the TargetRange row as the value to
                    ' 'record' as the value of the Insert Rule info in the 1st Insert Row - below is simply looking for
                    ' the value in the next row down where the value is 'written' in the successive row below the start row.
                    ' (There is an assumption here that these two separate 'categories' of logic - the logic to determine
                    ' the value of the insert rule cell to write into a row in which the value is zero (or blank???) - 
                    ' is consistent within the larger Insert Rows logic - in that the value that the Insert Rows logic
                    ' reads must be written by one and only one other Insert Rows logic!!!
                    ' 
                    ' There may be several instances of where the 'written value' of an insert rule is different from the
                    ' 'reference' value of an insert rule - the code is NOT 100% SURE WHICH INSTANCES OF THE 'REFERENCE'
                    ' VALUE HAS SPECIALIZED LOGIC THAT SCANS FOR A NEW VALUE - and of those that DO have specialized logic - 
                    ' whether they match EVERY OTHER INSTANCE OF THE WRITE INSERT RULE VALUE IN CASE THE UNDERLYING TEMPLATE
                    ' IS CHANGED.  This assumption of 'consistency' in the insert rule logic IS NOT VERIFIED and MAY LEAD TO
                    ' ISSUES IN THE FUTURE.
                    '
                    ' Perhaps a better way to handle this and avoid the 'predictability' assumptions and testing is to 
                    ' simply write a diagmostic routine that will check for these values that might be missing from
                    ' the write logic and alert the user to create write logic - and let the developer warn the template
                    ' user to email them any templates that create the error.

                    _moveNRowsDownHack = True
                    _moveNRowsDown = 0
                    ' Set Max # of rows to scan to determine the 'Last' insert row to move down - if rules not yet written.
                    Const MaxScan As Integer = 5
                    ' At most five rows below the target are checked for a rule value above 2.
                    ' Suppose the first two rows below are blank and the third holds 3. Then
                    ' _moveNRowsDown becomes 3 and the inserts start three rows down.
                    For j As Integer = 1 To MaxScan
                        If Val(targetRange.EntireRow.Cells(j, insertRuleColumn).Value) > 2 Then
                            _moveNRowsDown = j
                            Exit For
                        End If
                    Next
                    If _moveNRowsDown = 0 Then
                        '  No 'last' insert row was found - which means that this algorithm is not going to work - so turn off.
                        _moveNRowsDownHack = False
                    End If
                ElseIf aValue = InsertRuleRowType.FirstRow Then
                    _firstRowFlag = True
                End If
            End If
        End If

    End Sub


    Sub New(ByVal targetRange As SpreadsheetGear.IRange, ByVal numberOfInsertRows As Integer,
                                   ByVal insertRuleColumn As Integer,
                                   ByVal duplicateRangeNames As System.Collections.ObjectModel.Collection(Of String),
                                   workbook As SpreadsheetGear.IWorkbook)

        Me.New(targetRange, numberOfInsertRows, insertRuleColumn)
        _duplicateRangeNames = duplicateRangeNames
        Me._workbook = workbook


    End Sub

    ''' <summary>
    ''' Can be used to get the number of images for graphic insert sheets or the number of rows in data entry sheets.
    ''' This will be the number of images or number of rows INSERTED into the sheet as a result of the insert.
    ''' </summary>
    Public ReadOnly Property NumberOfInsertRows As Integer
        Get
            Return Me._numberOfInsertRows
        End Get
    End Property

    Public Sub Execute()
        ' Protection is lifted for the insert, and the earlier state is put back in Finally
        ' even when an insert fails. Exceptions are swallowed, so RowsInserted then keeps its
        ' previous value.
        Dim wasProtected As Boolean = False
        Try
            If Me.TargetRange IsNot Nothing Then
                wasProtected = Me.TargetRange.Worksheet.ProtectContents
                Me.TargetRange.Worksheet.ProtectContents = False
            End If
            _usesDuplicateRanges = False
            If (Me.DuplicateRangeNames IsNot Nothing) AndAlso (Me.DuplicateRangeNames.Count > 0) Then
                _usesDuplicateRanges = True
                Me.ExecuteDuplicateInsertRanges()
                ' Every named block is counted, whether or not it was reached. For example, 3
                ' rows with 4 names gives 12.
                Me.RowsInserted = Me.NumberOfInsertRows * Me.DuplicateRangeNames.Count
            Else
                If Me.TargetRange IsNot Nothing Then
                    If Me.InsertAsLastRowInRange Then
                        Me.InsertRowsUsingCopyDown_AtEndVersion(Me.TargetRange, True)
                    Else
                        Me.InsertRowsUsingCopyDown(Me.TargetRange, True)

                    End If
                    Me.RowsInserted = Me.NumberOfInsertRows

                End If
            End If

        Catch ex As Exception
        Finally
            If Me.TargetRange IsNot Nothing Then
                Me.TargetRange.Worksheet.ProtectContents = wasProtected
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The first pass inserts into the block that contains the target, and then into each block
    ''' listed after it at the same relative row. Blocks listed before it get nothing in either
    ''' pass. The second pass visits the blocks listed after it again with skipInsert set, so it
    ''' only copies down, resets and marks the rows inserted there. Names are resolved again on
    ''' each visit, so the ranges reflect rows already inserted. A name that fails is skipped
    ''' without stopping the others.
    ''' </summary>
    Private Sub ExecuteDuplicateInsertRanges()
        Dim meetsIntersect As Boolean = False
        Dim intersectingRow As Integer
        For Each dupName As String In Me.DuplicateRangeNames
            Try
                Dim dupRange As SpreadsheetGear.IRange = Me.Workbook.Names(dupName).RefersToRange
                If Me.TargetRange.Intersect(dupRange) IsNot Nothing Then
                    meetsIntersect = True
                    ' This is the offset of the target inside its block, and it is reused for
                    ' the other blocks. For example, target row 12 in a block starting at row
                    ' 10 gives 2.
                    intersectingRow = Me.TargetRange.Row - dupRange.Row
                    If Me.InsertAsLastRowInRange Then
                        Me.InsertRowsUsingCopyDown_AtEndVersion(Me.TargetRange, True, forceZeroItOut:=True)
                    Else
                        Me.InsertRowsUsingCopyDown(Me.TargetRange, True)
                    End If
                Else
                    If meetsIntersect Then
                        If Me.InsertAsLastRowInRange Then
                            Me.InsertRowsUsingCopyDown_AtEndVersion(dupRange.Cells(intersectingRow, 0))
                        Else
                            Me.InsertRowsUsingCopyDown(dupRange.Cells(intersectingRow, 0))

                        End If
                    End If
                End If
            Catch
            End Try
        Next
        meetsIntersect = False
        For Each dupName As String In Me.DuplicateRangeNames
            Try
                Dim dupRange As SpreadsheetGear.IRange = Me.Workbook.Names(dupName).RefersToRange
                If Me.TargetRange.Intersect(dupRange) IsNot Nothing Then
                    meetsIntersect = True
                    Continue For
                Else
                    If meetsIntersect Then
                        If Me.InsertAsLastRowInRange Then
                            Me.InsertRowsUsingCopyDown_AtEndVersion(dupRange.Cells(intersectingRow, 0), True, True)
                        Else
                            Me.InsertRowsUsingCopyDown(dupRange.Cells(intersectingRow, 0), False, True)

                        End If
                    End If
                End If
            Catch
            End Try
        Next
    End Sub

    Public ReadOnly Property DuplicateRangeNames As System.Collections.ObjectModel.Collection(Of String)
        Get
            Return Me._duplicateRangeNames
        End Get
    End Property

    Public ReadOnly Property TargetRange As SpreadsheetGear.IRange
        Get
            Return Me._targetRange
        End Get
    End Property

    Public ReadOnly Property Workbook As SpreadsheetGear.IWorkbook
        Get
            Return Me._workbook
        End Get
    End Property

    Private Sub InsertRowsUsingCopyDown(ByVal range As SpreadsheetGear.IRange, Optional ByVal seedOtherInfo As Boolean = False,
                                        Optional ByVal skipInsert As Boolean = False)

        If range IsNot Nothing Then
            ' The start moves one row down for a first-row target. While the rule values are
            ' still unwritten, it moves _numberOfInsertRows down by _moveNRowsDown rows
            ' instead.
            If _firstRowFlag Then
                range = range.Cells(1, 0)
            ElseIf _moveNRowsDownHack Then
                range = range.Cells(_moveNRowsDown, 0)
            End If
            ' The range is resized to exactly _numberOfInsertRows rows from its first row.
            ' With 3 rows, a one-cell target becomes the target row through two rows below it.
            If range.RowCount <> _numberOfInsertRows Then
                range = range.Cells(0, 0, _numberOfInsertRows - 1, 0)
            End If

            range = range.EntireRow
            Try
                ' The lock is held for every edit and released in Finally, even when a step
                ' fails.
                range.WorkbookSet.GetLock()

                If Not skipInsert Then
                    range.Insert(SpreadsheetGear.InsertShiftDirection.Down)
                End If
                ' Row -1 is the row above the new block, and CopyDown fills the new rows from
                ' it. For example, when rows 11 to 13 are inserted, row 10 is copied into rows
                ' 11, 12 and 13.
                range.Cells(-1, 0, range.RowCount - 1, 0).EntireRow.CopyDown()
                'Clears borders from seeded cells - previous row style includes borders and SSGear sets these
                ' new seeded cells with prev border style.
                For Each rangeCell As SpreadsheetGear.IRange In range.Cells
                    rangeCell.Borders(SpreadsheetGear.BordersIndex.EdgeRight).LineStyle = SpreadsheetGear.LineStyle.None
                Next
                If _firstRowFlag Then
                    ' The loop shifts up one row, so it covers the target row and the first
                    ' N-1 new rows. Take target row 10 with three rows inserted as 11 to 13.
                    ' The loop covers rows 10 to 12, then row 10 gets FirstRow and row 13 gets
                    ' NotFirstRow.
                    range = range.Cells(-1, 0, _numberOfInsertRows - 2, 0)
                End If
                For Each rng As SpreadsheetGear.IRange In range.Rows
                    If rng.Hidden Then
                        rng.Hidden = False
                    End If
                    ZeroItOut(rng.EntireRow)
                    If seedOtherInfo Then
                        ' The cell is unlocked so the marker can still be edited once
                        ' protection is restored.
                        rng.Cells(0, 0).Value = "Inserted Row"
                        rng.Cells(0, 0).Locked = False
                        If Me._insertRuleColumn <> 0 Then
                            rng.EntireRow.Cells(0, _insertRuleColumn).Value = Val(InsertRuleRowType.MiddleRow)
                        End If
                    End If
                Next
                If _firstRowFlag Then
                    ' _firstRowFlag is only set when a rule column exists, so these writes
                    ' never land in column 0.
                    range.Cells(0, 0).EntireRow.Cells(0, _insertRuleColumn).Value = Val(InsertRuleRowType.FirstRow)
                    range.Cells(_numberOfInsertRows, 0).EntireRow.Cells(0, _insertRuleColumn).Value = Val(InsertRuleRowType.MiddleRow)
                End If

            Catch ex As Exception
                Throw
            Finally
                range.WorkbookSet.ReleaseLock()

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Difference between Original and AtEndVersion - also zero's out the first (TargetRange).
    ''' </summary>
    Private Sub InsertRowsUsingCopyDown_AtEndVersion(ByVal range As SpreadsheetGear.IRange, Optional ByVal seedOtherInfo As Boolean = False,
                                        Optional ByVal skipInsert As Boolean = False,
                                        Optional ByVal forceZeroItOut As Boolean = False)

        ' Unlike InsertRowsUsingCopyDown, no first-row or move-down shift is applied. Rows are
        ' inserted at the target, which pushes the target row to the end of the block.
        If range IsNot Nothing Then
            If range.RowCount <> _numberOfInsertRows Then
                range = range.Cells(0, 0, _numberOfInsertRows - 1, 0)
            End If

            range = range.EntireRow
            Try
                range.WorkbookSet.GetLock()

                If Not skipInsert Then
                    range.Insert(SpreadsheetGear.InsertShiftDirection.Down)
                End If
                range.Cells(-1, 0, range.RowCount - 1, 0).EntireRow.CopyDown()
                'Clears borders from seeded cells - previous row style includes borders and SSGear sets these
                ' new seeded cells with prev border style.
                For Each rangeCell As SpreadsheetGear.IRange In range.Cells
                    rangeCell.Borders(SpreadsheetGear.BordersIndex.EdgeRight).LineStyle = SpreadsheetGear.LineStyle.None
                Next

                'Change to not copy down to row 1 - which will erase current (and duplicate of totals) - and allow proper redo of totals
                '  * We must overwrite a bunch of values so that they do not overwrite the TargetRange row cells with copydown blanks/garbage *
                range = range.Cells(1, 0, range.RowCount, 0)

                range = range.EntireRow

                For Each rng As SpreadsheetGear.IRange In range.Rows
                    If rng.Hidden Then
                        rng.Hidden = False
                    End If
                    ' This applies only to the first row of the shifted block: the old target,
                    ' its last row, gives its input values to the row above the block. Take two
                    ' rows inserted at target row 20. The old target moves to row 22, and row
                    ' 20, a copy of row 19, receives row 22's unlocked non-formula values. Rows
                    ' 21 and 22 are then reset and marked, so the blank rows end up last.
                    If rng.Row = range.Rows.Row Then
                        ' copy non locked values down to TargetRange row that are NOT formulas - which are populated by rules elsewhere in code
                        Dim aRange As SpreadsheetGear.IRange = range.Cells(-1, 0, -1, 0)
                        aRange = aRange.EntireRow
                        For i As Integer = 0 To aRange.ColumnCount - 1
                            With aRange.Cells(0, i)
                                If Not (.HasFormula) And Not (.Locked) Then
                                    .Value = range.Cells(range.RowCount - 1, i).Value
                                End If
                            End With

                        Next

                    End If

                    ' Without duplicates, every row is reset. With duplicates, the target
                    ' block is reset through forceZeroItOut, and the other blocks are reset
                    ' only in the pass that sets skipInsert.
                    If forceZeroItOut Or Not Me._usesDuplicateRanges _
                      Or (Me._usesDuplicateRanges AndAlso skipInsert) Then
                        ZeroItOut(rng.EntireRow)

                    End If
                    If seedOtherInfo Then
                        ' A locked marker cell is left as it is, whereas the other version
                        ' unlocks it.
                        If Not rng.Cells(0, 0).Locked Then
                            rng.Cells(0, 0).Value = "Inserted Row"

                        End If
                        If Me._insertRuleColumn <> 0 Then
                            rng.EntireRow.Cells(0, _insertRuleColumn).Value = Val(InsertRuleRowType.MiddleRow)
                        End If
                    End If
                Next

            Catch ex As Exception
                Throw
            Finally
                range.WorkbookSet.ReleaseLock()

            End Try
        End If
    End Sub

    Private Sub ZeroItOut(ByVal range As SpreadsheetGear.IRange)
        ' Only unlocked, non-formula cells holding numbers are set to 0, while the rule
        ' column, text and formulas keep their values. IsNumeric also treats numeric text such
        ' as "12" as numeric, so it is reset too. The columns run from the row's first column
        ' for as many columns as the used range has.
        For i As Integer = 0 To range.Worksheet.UsedRange.ColumnCount - 1
            If _insertRuleColumn <> i Then
                With range.Cells(0, i)
                    If Not (.HasFormula) And Not (.Locked) Then
                        Dim theValue As Object = .Value
                        If IsNumeric(theValue) Then
                            .Value = 0
                        End If
                    End If
                End With
            End If
        Next
    End Sub
End Class
