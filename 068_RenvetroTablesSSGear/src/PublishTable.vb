' Turns a table definition into a RangeItem of spreadsheet cells for publishing, then serializes
' it to HTML on request. SpreadsheetModel must be set before Display, because its setter caches
' the SpreadsheetGear workbook whose lock every range read takes. For classic tables, Display
' builds the bounding box of the table's named ranges and drops rows named by hide ranges. It then
' keeps only the columns listed for the current TableView and asks the workbook for a RangeItem;
' quarters-and-years PAV views also copy row instructions and collapse quarter columns. Create and
' GetTableWidthInPoints then read the stored _displayRangeItem.
Imports Renvetro.Data.Sections
Imports Renvetro.Tables.HTML
Imports Renvetro.Tables.Definitions
Imports SpreadsheetGear
Imports Renvetro.Data
Imports System.Collections.ObjectModel

Public Class PublishTable
  Implements IDisplayTable
  Implements IPublishTableExtended

#Region "Properties"

  ''' <summary>
  ''' Underlying SpreadsheetGear workbook of the model, cached by the SpreadsheetModel setter and
  ''' used only for GetLock/ReleaseLock and defined-name lookup.
  ''' </summary>
  Private _workbook As SpreadsheetGear.IWorkbook
  Private _tableFormat As TableFormat = TableFormat.HTML
  Private _spreadsheetModel As SpreadsheetModel

  Private _excludedColumns As New Collection(Of Int32)
  Private _excludedRows As New Collection(Of Int32)
  ''' <summary>
  ''' Result of the last Display call, read by Create and GetTableWidthInPoints; it is Nothing after
  ''' a classic Display that threw.
  ''' </summary>
  Private _displayRangeItem As RangeItem

  ''' <summary>
  ''' Zero-based sheet row and column of the display box's top-left cell, reset by
  ''' InitializeProperties and set by BuildDisplayRange.
  ''' </summary>
  Private _startColumn As Int32
  Private _startRow As Int32
  ''' <summary>
  ''' Sheet row and column indexes that stay in the published table, filled in ascending order by
  ''' BuildDisplayRange and then thinned by hide ranges and the view's column list.
  ''' </summary>
  Private _selectedRows As Collection(Of Int32)
  Private _selectedColumns As Collection(Of Int32)

#End Region

#Region "IDisplayTable"

  Private _view As PublishTableView = PublishTableView.PlanBody
  Private _includeFormatting As Boolean = False

  ''' <summary>
  ''' User-defined tables skip InitializeProperties and all hide and column logic: they take
  ''' PrintArea on the sheet named in the title, or else the title range itself, and only drop
  ''' hidden rows and columns.
  ''' </summary>
  Sub Display(tableDefinition As TableDefinition) Implements IDisplayTable.Display

    If TypeOf (tableDefinition) Is ClassicUserDefinedTableDefinition Then
      _displayRangeItem = Nothing
      With CType(tableDefinition, ClassicUserDefinedTableDefinition)
        If (Not .PrintArea Is Nothing AndAlso .PrintArea <> "") Then
          ' The title is a range reference whose worksheet name qualifies PrintArea; the name is
          ' wrapped in quotes so sheet names with spaces still form a valid reference.
          Dim sheetName As String = _
            _spreadsheetModel.CurrentWorkbook.GetWorksheetNameFromRangeReference(tableDefinition.Title)

          If (Not sheetName Is Nothing) Then
            _displayRangeItem = _
              _spreadsheetModel.CurrentWorkbook.GetRangeItem("'" & sheetName & "'!" & .PrintArea, False)
          End If
        End If

        ' Falls back to the title range when there is no print area or no sheet name could be read
        ' from the title.
        If (_displayRangeItem Is Nothing) Then
          _displayRangeItem = _
            _spreadsheetModel.CurrentWorkbook.GetRangeItem(tableDefinition.Title, False)
        End If

        _displayRangeItem.RemoveHiddenRowsAndColumns()
      End With

    Else

      ' Any exception below clears _displayRangeItem and is passed on to the caller.
      Try
        'initialize the object properties
        InitializeProperties()

        Dim displayRange As String = Nothing
        ' Definitions of any other type return here with _displayRangeItem left as an earlier call
        ' set it.
        If (Not TypeOf (tableDefinition) Is ClassicTableDefinition) Then
          Return
        End If

        Dim classicTable As ClassicTableDefinition = CType(tableDefinition, ClassicTableDefinition)

        'get the range data for this table
        displayRange = BuildDisplayRange(classicTable.RangeNames)

        'Matrix for the hidden rows
        For Each hideRange As String In classicTable.HideRanges
          ' Hide ranges whose summary is not found are skipped; a summary named with the rowhide
          ' prefix removes its rows from SelectedRows, a requested name with the colhide prefix
          ' removes its columns, and any other name changes nothing.
          Dim rangeSummary As RangeSummary = Me.SpreadsheetModel.CurrentWorkbook.GetRangeSummary(hideRange)
          If rangeSummary Is Nothing Then
            Continue For
          End If

          If Left(rangeSummary.Name, Len("rowhide")) = "rowhide" Then
            For r As Int32 = rangeSummary.StartRow To (rangeSummary.StartRow + rangeSummary.RowCount - 1)
              If SelectedRows.Contains(r) Then
                SelectedRows.Remove(r)
              End If
            Next
          ElseIf Left(hideRange, Len("colhide")) = "colhide" Then
            ' Errors while removing columns are swallowed and the loop moves on to the next hide
            ' range.
            Try
              For c As Int32 = rangeSummary.StartColumn To (rangeSummary.StartColumn + rangeSummary.ColumnCount - 1)
                If SelectedColumns.Contains(c) Then
                  SelectedColumns.Remove(c)
                End If
              Next
            Catch ex As Exception
            End Try
          End If
        Next

        ' Publish hide ranges remove rows only, whatever their name, and the collection may be
        ' Nothing.
        If (Not classicTable.PublishHideRanges Is Nothing) Then
          For Each hideRange As String In classicTable.PublishHideRanges
            Dim rangeSummary As RangeSummary = Me.SpreadsheetModel.CurrentWorkbook.GetRangeSummary(hideRange)
            If Not rangeSummary Is Nothing Then
              For r As Int32 = rangeSummary.StartRow To (rangeSummary.StartRow + rangeSummary.RowCount - 1)
                If SelectedRows.Contains(r) Then
                  SelectedRows.Remove(r)
                End If
              Next
            End If
          Next
        End If

        'Get the column collections

        Dim tableColumns As String = Nothing
        ' The plan body takes PrintCols; the months-and-years and quarters-and-years appendices
        ' append AppYearCols to AppCols, months only uses AppCols alone, and an appendix without
        ' AppCols falls back to PrintCols. A view not listed leaves tableColumns Nothing.
        Select Case TableView
          Case PublishTableView.PlanBody
            tableColumns = classicTable.PrintCols

          Case PublishTableView.AppendixMonthsAndYears
            If (Not classicTable.AppCols Is Nothing AndAlso classicTable.AppCols <> "") Then
              tableColumns = classicTable.AppCols
              If (Not classicTable.AppYearCols Is Nothing AndAlso classicTable.AppYearCols <> "") Then
                tableColumns &= "," & classicTable.AppYearCols
              End If
            Else
              tableColumns = classicTable.PrintCols
            End If

          Case PublishTableView.AppendixMonthsOnly
            If (Not classicTable.AppCols Is Nothing AndAlso classicTable.AppCols <> "") Then
              tableColumns = classicTable.AppCols
            Else
              tableColumns = classicTable.PrintCols
            End If

          Case PublishTableView.AppendixQuartersAndYears
            If (Not classicTable.AppCols Is Nothing AndAlso classicTable.AppCols <> "") Then
              tableColumns = classicTable.AppCols
              If (Not classicTable.AppYearCols Is Nothing AndAlso classicTable.AppYearCols <> "") Then
                tableColumns &= "," & classicTable.AppYearCols
              End If
            Else
              tableColumns = classicTable.PrintCols
            End If
        End Select

        ' Despite its name, hiddenCols holds the columns to show. Example: SelectedColumns
        ' {3,4,5,6} and a list giving {4,6,9} leave {4,6}, kept in SelectedColumns order; listed
        ' columns outside the box are ignored.
        Dim hiddenCols As Collection(Of Int32) = ClassicTableDefinition.WorkbookColumnsToNumberCollection(tableColumns)
        Dim showCols As New Collection(Of Int32)

        For Each colNum As Int32 In SelectedColumns
          If (hiddenCols.Contains(colNum)) Then showCols.Add(colNum)
        Next
        SelectedColumns = showCols

        ' The workbook builds the RangeItem from the box address plus the surviving sheet row and
        ' column indexes.
        _displayRangeItem = _
          _spreadsheetModel.CurrentWorkbook.GetRangeItem(displayRange, SelectedRows, SelectedColumns, False)

        If (Not _displayRangeItem Is Nothing) Then
          ' Columns flagged hidden get their widths replaced by the widths the sheet reports with
          ' the column shown.
          _displayRangeItem = CorrectColumnIsHiddenBugs(_displayRangeItem)
        End If

        ' Only quarters-and-years views of PAV tables copy row instructions and collapse quarters.
        If TableView = PublishTableView.AppendixQuartersAndYears AndAlso CType(tableDefinition, ClassicTableDefinition).PAVObject Then
          Dim pavClassic As ClassicTableDefinition = CType(tableDefinition, ClassicTableDefinition)
          Try
            ' The lock spans reading the rule column; any error there is swallowed and the quarter
            ' collapse below still runs.
            _workbook.WorkbookSet.GetLock()

            If pavClassic.QuartersRulesCol <> 0 Then
              Dim range As IRange = CType(Me.SpreadsheetModel.CurrentWorkbook, Workbook).GetRange(_displayRangeItem.ID)
              Dim rowIndex As Int32 = 0
              ' rowIndex advances only on rows kept in SelectedRows, so the Nth kept sheet row
              ' feeds the Nth RangeItem row; EntireRow(0, QuartersRulesCol) reads that column
              ' counted from column A of the row.
              For Each r As IRange In range.Rows
                If SelectedRows.Contains(r.Row) Then
                  _displayRangeItem.Rows(rowIndex).Instruction = r.EntireRow(0, pavClassic.QuartersRulesCol).Text
                  rowIndex += 1
                End If
              Next

            End If

          Catch
          Finally
            _workbook.WorkbookSet.ReleaseLock()
          End Try

          'Add the Quarter columns if possible:
          Dim quartersCols As Collection(Of Int32) = ClassicTableDefinition.WorkbookColumnsToNumberCollection(pavClassic.QuarterlyCols)
          ' Collapsing needs exactly four quarter columns; any other count leaves the columns as
          ' they are.
          If quartersCols.Count = 4 Then

            ' Quarters run from Q4 back to Q1 and positions are counted in SelectedColumns, which
            ' the collapse does not change, so each collapsed span lies right of the quarters
            ' still to process. A quarter column at position 5 sums positions 3 to 5 under its
            ' label; a quarter column not shown is skipped.
            For q As Int32 = 3 To 0 Step -1
              Dim quarterText As String
              Select Case q
                Case 0 : quarterText = "Q1"
                Case 1 : quarterText = "Q2"
                Case 2 : quarterText = "Q3"
                Case Else : quarterText = "Q4"
              End Select

              Dim visibleIndex As Int32 = 0
              For Each c As Int32 In SelectedColumns
                If c = quartersCols.Item(q) Then
                  _displayRangeItem.SumAndCollapseColumns(visibleIndex - 2, visibleIndex, quarterText)
                  Exit For
                End If
                visibleIndex += 1
              Next
            Next

          End If

        End If

      Catch ex As Exception
        _displayRangeItem = Nothing
        Throw
      End Try

    End If
  End Sub

  ''' <summary>
  ''' Walks the item's columns in step with SelectedColumns; each column flagged hidden has its
  ''' sheet column unhidden just long enough to read Width in points and ColumnWidth in characters,
  ''' then its hidden state is restored. Errors are swallowed and the item is returned either way.
  ''' </summary>
  Private Function CorrectColumnIsHiddenBugs(rangeitem As RangeItem) As RangeItem
    Dim irange As IRange = Nothing

    If (Not rangeitem.Columns Is Nothing) Then
      Try
        _workbook.WorkbookSet.GetLock()


        Dim columnIndex As Int32 = 0
        ' columnIndex is the position in rangeitem.Columns; SelectedColumns maps it to the sheet
        ' column, which is turned into an offset into the range named by rangeitem.ID.
        For Each col As Column In rangeitem.Columns
          If (col.IsHidden) Then
            If (irange Is Nothing) Then
              irange = CType(_spreadsheetModel.CurrentWorkbook, Workbook).GetRange(rangeitem.ID)
            End If

            ' Example: irange starting at column 3 with SelectedColumns(2) = 7 gives Cells(0, 4),
            ' which is sheet column 7.
            With irange.Cells(0, SelectedColumns(columnIndex) - irange.Column).EntireColumn
              Dim isHidden As Boolean = .Hidden
              .Hidden = False
              col.Width = .Width
              col.WidthInChars = .ColumnWidth
              .Hidden = isHidden
            End With


          End If
          columnIndex += 1
        Next
      Catch
      Finally
        _workbook.WorkbookSet.ReleaseLock()
      End Try
    End If

    Return rangeitem
  End Function

  ''' <summary>
  ''' Clears the start position and gives Display fresh row and column collections, so nothing from
  ''' an earlier call carries over.
  ''' </summary>
  Private Sub InitializeProperties()
    StartColumn = 0
    StartRow = 0

    SelectedRows = New Collection(Of Int32)
    SelectedColumns = New Collection(Of Int32)
  End Sub

#End Region

#Region "ISerialTable"

  ''' <summary>
  ''' Serializes whatever the last Display left in _displayRangeItem, so Display must run first.
  ''' </summary>
  Function Create() As String Implements IPublishTable.Create
    Dim htmlBoxModel As HTMLTableModel = HTMLTableModel.CreateHTMLTableModel(_displayRangeItem)
    Return htmlBoxModel.Serialize()

  End Function

#End Region

#Region "IPublishTable"

  Property TableFormat() As Renvetro.Tables.TableFormat Implements IPublishTable.TableFormat
    Get
      Return _tableFormat
    End Get
    Set(ByVal value As Renvetro.Tables.TableFormat)
      _tableFormat = value
    End Set
  End Property

  ''' <summary>
  ''' The setter casts to the concrete SpreadsheetModel and caches its SpreadsheetGear workbook; a
  ''' model of any other type fails the cast.
  ''' </summary>
  Property SpreadsheetModel() As ISpreadsheetModel Implements IPublishTableExtended.SpreadsheetModel
    Get
      Return _spreadsheetModel
    End Get
    Set(value As ISpreadsheetModel)
      _spreadsheetModel = CType(value, SpreadsheetModel)
      _workbook = CType(Me.SpreadsheetModel.CurrentWorkbook.InternalImplementationObject, SpreadsheetGear.IWorkbook)
    End Set
  End Property

  'Sets the display range of the table - Title of the table object in the tabledefinition
  'equals display range of classic tables
  Private Function BuildDisplayRange(ByVal rangeNames As Collection(Of String)) As String
    ' Grows pageInfo to the bounding box of every resolved name, then records each of its rows and
    ' columns as selected and returns its address.
    Dim pageRange As IRange = Nothing

    Dim queuedRanges As New Collection(Of IRange)
    Dim pageInfo As IRange = Nothing

    For Each namedRange As String In rangeNames

      pageRange = GetNamedRange(namedRange)

      ' The first resolved range seeds the box; names that do not resolve are skipped.
      If (pageInfo Is Nothing) Then
        pageInfo = pageRange
        queuedRanges.Add(pageRange)
      ElseIf pageRange IsNot Nothing Then
        queuedRanges.Add(pageRange)
        Dim startRowIndex As Int64 = 0
        Dim startColumnIndex As Int64 = 0
        Dim endRowIndex As Int64 = 0
        Dim endColumnIndex As Int64 = 0

        'The range is too small - increase it
        If pageRange.Row < pageInfo.Row Then
          startRowIndex = pageRange.Row - pageInfo.Row
        End If
        If pageRange.Row + pageRange.RowCount - 1 > pageInfo.Row + pageInfo.RowCount - 1 Then
          endRowIndex = pageRange.Row + pageRange.RowCount - pageInfo.Row - 1
        Else
          endRowIndex = pageInfo.RowCount - 1
        End If

        If pageRange.Column < pageInfo.Column Then
          startColumnIndex = pageRange.Column - pageInfo.Column
        End If
        If pageRange.Column + pageRange.ColumnCount - 1 > pageInfo.Column + pageInfo.ColumnCount - 1 Then
          endColumnIndex = pageRange.Column + pageRange.ColumnCount - pageInfo.Column - 1
        Else
          endColumnIndex = pageInfo.ColumnCount - 1
        End If

        ' Offsets are relative to pageInfo, so a negative start extends it up or left. Example: a
        ' box on rows 10 to 19 and a range on rows 5 to 24 give start -5 and end 14, so the new
        ' box spans rows 5 to 24; a range inside the box leaves start 0 and end RowCount - 1.
        pageInfo = pageInfo.Cells(startRowIndex, startColumnIndex, endRowIndex, endColumnIndex)

      End If
    Next

    StartColumn = pageInfo.Column
    StartRow = pageInfo.Row

    ' Appends absolute sheet indexes to the collections InitializeProperties created, e.g.
    ' StartRow 5 with three rows adds 5, 6 and 7.
    Dim rowCount As Int32 = pageInfo.RowCount
    For rowIndex As Int32 = 0 To (rowCount - 1)
      SelectedRows.Add(rowIndex + StartRow)
    Next

    Dim colCount As Int32 = pageInfo.ColumnCount
    For colIndex As Int32 = 0 To colCount - 1
      SelectedColumns.Add(colIndex + StartColumn)
    Next

    Dim displayRange As String = Nothing
    Try
      _workbook.WorkbookSet.GetLock()
      ' Relative A1 address that includes the external workbook and sheet part; if this fails the
      ' error is swallowed and Nothing is returned.
      displayRange = pageInfo.GetAddress(False, False, ReferenceStyle.A1, True, Nothing)

    Catch
    Finally
      _workbook.WorkbookSet.ReleaseLock()
    End Try


    Return displayRange
  End Function

  ''' <summary>
  ''' Returns the range a defined name refers to, or Nothing when the name lookup gives Nothing;
  ''' other errors reach the caller after the lock is released.
  ''' </summary>
  Private Function GetNamedRange(ByVal namedRange As String) As IRange
    Dim localRange As IRange = Nothing
    Dim nm As IName = Nothing

    Try
      _workbook.WorkbookSet.GetLock()

      nm = _workbook.Names(namedRange)
      If nm IsNot Nothing Then
        localRange = nm.RefersToRange
      End If
    Finally
      _workbook.WorkbookSet.ReleaseLock()
    End Try
    Return localRange
  End Function

  Private Property StartColumn() As Int32
    Get
      Return _startColumn
    End Get
    Set(ByVal value As Int32)
      _startColumn = value
    End Set
  End Property

  Private Property StartRow() As Int32
    Get
      Return _startRow
    End Get
    Set(ByVal value As Int32)
      _startRow = value
    End Set
  End Property

  Private Property SelectedRows() As Collection(Of Int32)
    Get
      Return _selectedRows
    End Get
    Set(ByVal value As Collection(Of Int32))
      _selectedRows = value
    End Set
  End Property

  Private Property SelectedColumns() As Collection(Of Int32)
    Get
      Return _selectedColumns
    End Get
    Set(ByVal value As Collection(Of Int32))
      _selectedColumns = value
    End Set
  End Property

  Property IncludeFormatting() As Boolean Implements IPublishTable.IncludeFormatting
    Get
      Return _includeFormatting
    End Get
    Set(ByVal value As Boolean)
      _includeFormatting = value
    End Set
  End Property

#End Region

#Region " IPublishTableExtended"

  ''' <summary>
  ''' Adds up Width over the columns of the last display range, giving 0 when Display has produced
  ''' none.
  ''' </summary>
  Public Function GetTableWidthInPoints() As Double Implements IPublishTableExtended.GetTableWidthInPoints
    If (_displayRangeItem Is Nothing) Then Return 0

    Dim width As Double = 0
    For Each c As Column In _displayRangeItem.Columns
      width += c.Width
    Next

    Return width

  End Function

  Public Property TableView() As Renvetro.Data.Sections.PublishTableView Implements IPublishTableExtended.TableView
    Get
      Return _view
    End Get
    Set(ByVal value As Renvetro.Data.Sections.PublishTableView)
      _view = value
    End Set
  End Property
#End Region

  Private _include2ndYear As Boolean = False
End Class
