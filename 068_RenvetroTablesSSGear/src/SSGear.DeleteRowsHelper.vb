' Deletes a block of whole rows from a worksheet, optionally repeating the deletion at the same
' offset in a series of duplicate named ranges. The constructor reads an insert-rule value from
' the target row to decide whether deletion starts at the target, one row below it, or a few rows
' further down. Execute then lifts sheet protection, deletes through DeleteRows, records
' RowsDeleted and restores protection.
Imports SpreadsheetGear
Imports System.Collections.ObjectModel


Public Class DeleteRowsHelper

  Private _numberofRows As String
  Private _targetRange As IRange
  Private _duplicateRangeNames As Collection(Of String)
  Private _insertRuleColumn As Int32
  Private _numberOfDeleteRows As Int32
  Private _firstRowFlag As Boolean = False
  Private _moveNRowsDownHack As Boolean = False
  Private _moveNRowsDown As Int32 = 0
  Private _rowsDeleted As Int32
  Private _workbook As SpreadsheetGear.IWorkbook

  Public Property RowsDeleted() As Int32
    Get
      Return _rowsDeleted
    End Get
    Set(ByVal value As Int32)
      _rowsDeleted = value
    End Set
  End Property

  ''' <summary>
  ''' With no target the object keeps no state and deletes nothing. A rule value of 0 searches the
  ''' next one to five rows for the first rule value above 2 and shifts deletion there, e.g. values
  ''' 1 and 3 below give a shift of 2; if none is found no shift applies. A value equal to
  ''' InsertRuleRowType.FirstRow shifts deletion one row down.
  ''' </summary>
  Public Sub New(ByVal targetRange As IRange, numberOfDeleteRows As Int32, insertRuleColumn As Int32)
    If targetRange Is Nothing Then Exit Sub

    _targetRange = targetRange
    _insertRuleColumn = insertRuleColumn
    _numberOfDeleteRows = numberOfDeleteRows

    If _insertRuleColumn <> 0 Then
      Dim ruleValue As Double = Val(targetRange.EntireRow.Cells(0, insertRuleColumn).Value)
      If (ruleValue = 0) Then
        _moveNRowsDownHack = True
        _moveNRowsDown = 0

        For offset As Int32 = 1 To 5
          If (Val(targetRange.EntireRow.Cells(offset, insertRuleColumn).Value) > 2) Then
            _moveNRowsDown = offset
            Exit For
          End If
        Next

        If (_moveNRowsDown = 0) Then
          _moveNRowsDownHack = False
        End If
      ElseIf ruleValue = Renvetro.Tables.Windows.Forms.InsertRuleRowType.FirstRow Then
        _firstRowFlag = True
      End If

    End If

  End Sub

  Public Sub New(ByVal targetRange As IRange, numberOfDeleteRows As Int32, insertRuleColumn As Int32, ByVal duplicateRangeNames As Collection(Of String), workbook As SpreadsheetGear.IWorkbook)
    Me.New(targetRange, numberOfDeleteRows, insertRuleColumn)
    _duplicateRangeNames = duplicateRangeNames
    _workbook = workbook
  End Sub

  Public ReadOnly Property numberOfDeleteRows As Int32
    Get
      Return _numberOfDeleteRows
    End Get
  End Property

  ''' <summary>
  ''' Protection is restored in Finally even when a deletion throws. With duplicate names,
  ''' RowsDeleted is numberOfDeleteRows times the number of names, however many deletions actually
  ''' ran.
  ''' </summary>
  Public Sub Execute()
    Dim protectsheet As Boolean = False

    Try
      If Not (TargetRange Is Nothing) Then
        protectsheet = TargetRange.Worksheet.ProtectContents
        TargetRange.Worksheet.ProtectContents = False
      End If
      If (Not DuplicateRangeNames Is Nothing AndAlso DuplicateRangeNames.Count > 0) Then
        ExecuteDuplicateDeleteRanges()

        RowsDeleted = numberOfDeleteRows * DuplicateRangeNames.Count
      Else
        If Not (TargetRange Is Nothing) Then

          DeleteRows(TargetRange)
          RowsDeleted = numberOfDeleteRows
        End If
      End If

    Catch ex As Exception
      Throw
    Finally

      If Not (TargetRange Is Nothing) Then
        TargetRange.Worksheet.ProtectContents = protectsheet
      End If

    End Try
  End Sub

  ''' <summary>
  ''' Names before the one overlapping the target are skipped; that one fixes rowOffset and deletes
  ''' at the target, and each later name deletes at the same offset inside its own range. Example:
  ''' target row 12 in a range starting at row 10 gives offset 2, so a later copy starting at row 40
  ''' loses rows from 42. Names that fail to resolve are skipped silently.
  ''' </summary>
  Private Sub ExecuteDuplicateDeleteRanges()
    Dim rowOffset As Int32
    Dim foundFirst As Boolean = False

    For Each sRangeName As String In DuplicateRangeNames
      Try
        Dim contextRange As IRange = Me.Workbook.Names(sRangeName).RefersToRange

        If Not TargetRange.Intersect(contextRange) Is Nothing Then
          foundFirst = True
          rowOffset = TargetRange.Row - contextRange.Row 'Calc offset to true target
          DeleteRows(TargetRange)

        ElseIf foundFirst = True Then
          'set offset and delete
          DeleteRows(contextRange.Cells(rowOffset, 0))
        End If
      Catch
      End Try

    Next
  End Sub

  Public ReadOnly Property DuplicateRangeNames() As Collection(Of String)
    Get
      Return _duplicateRangeNames
    End Get
  End Property

  Public ReadOnly Property TargetRange() As IRange
    Get
      Return _targetRange
    End Get
  End Property

  Public ReadOnly Property Workbook() As SpreadsheetGear.IWorkbook
    Get
      Return _workbook
    End Get
  End Property

  ''' <summary>
  ''' Applies the constructor's shift, sizes the block to exactly numberOfDeleteRows rows from its
  ''' first row, widens it to whole rows and deletes them, shifting cells up under the workbook-set
  ''' lock.
  ''' </summary>
  Private Sub DeleteRows(ByVal range As IRange)
    If range Is Nothing Then Exit Sub

    If (_firstRowFlag) Then
      range = range.Cells(1, 0)
    ElseIf (_moveNRowsDownHack) Then
      range = range.Cells(_moveNRowsDown, 0)
    End If

    If range.RowCount <> _numberOfDeleteRows Then
      range = range.Cells(0, 0, _numberOfDeleteRows - 1, 0)
    End If

    range = range.EntireRow

    Try
      range.WorkbookSet.GetLock()
      range.Delete(DeleteShiftDirection.Up)
    Catch ex As Exception
      Throw

    Finally
      range.WorkbookSet.ReleaseLock()
    End Try

  End Sub

End Class
