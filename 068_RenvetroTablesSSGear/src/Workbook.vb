' Adapts a SpreadsheetGear workbook to the IWorkbook interface. Text keys (defined names, sheet
' names or "Sheet!Address" references) are resolved to ranges, those ranges are copied into
' RangeItem objects made of rows, cells, number formats and styles, and edited RangeItems are
' written back cell by cell. Nearly every workbook access is wrapped in the workbook set's
' GetLock/ReleaseLock pair, and many methods swallow failures and return Nothing instead of
' throwing. Row count differences between an item and its sheet range are settled through
' InsertCommand and DeleteCommand, using table definitions supplied by handlers of the GetTableDef
' event. Each RangeItem built here is wired to NotifyUpdateDataItem, which saves, reverts and
' caches items, and cached items are refreshed after workbook-wide formatting commands.
Imports System.ComponentModel
Imports Renvetro.Fact
Imports System.IO
Imports Renvetro.Data
Imports Renvetro.Tables.Definitions
Imports Renvetro.Data.Styles
Imports System.Drawing
Imports Renvetro.Tables.Commands
Imports Renvetro.Tables.SSGear.Windows.Forms
Imports System.Collections.ObjectModel

''' <summary>
''' State kept across calls includes the wrapped workbook, a lazily built worksheet collection, view
''' flags, a lazily read currency symbol, the last table definition used by FormulaReset, and
''' RangeItems cached by ID for refreshing after formatting commands.
''' </summary>
Public Class Workbook
    Implements IWorkbook

    ''' <summary>
    ''' Pairs a resolved range with its RangeSummary so SaveRangeItem can tell whether the key named
    ''' a whole worksheet. The constructor sets only Range, and Summary stays Nothing unless the
    ''' caller assigns it.
    ''' </summary>
    Private Class WrappedSSGearRange
        Public Range As SpreadsheetGear.IRange
        Public Summary As RangeSummary
        Public Sub New(range As SpreadsheetGear.IRange)
            Me.Range = range
        End Sub
    End Class


    ''' <summary>
    ''' Wraps an already open workbook by reference.
    ''' </summary>
    Public Sub New(workbook As SpreadsheetGear.IWorkbook)
        InternalWorkbook = workbook
    End Sub

    ''' <summary>
    ''' Opens the file into the given workbook set, so this workbook shares that set's lock with the
    ''' set's other workbooks.
    ''' </summary>
    Public Sub New(fileName As String, workbookSet As SpreadsheetGear.IWorkbookSet)
        InternalWorkbook = workbookSet.Workbooks.Open(fileName)
    End Sub

    ''' <summary>
    ''' Opens the file through SpreadsheetGear.Factory.GetWorkbook, which places it in a workbook
    ''' set of its own.
    ''' </summary>
    Public Sub New(fileName As String)
        InternalWorkbook = SpreadsheetGear.Factory.GetWorkbook(fileName)
    End Sub

    ''' <summary>
    ''' Copies the whole stream, one byte at a time and starting from position 0 whatever its
    ''' current position, into a file that is created or overwritten. SaveTo uses it to write a
    ''' workbook that was serialized into memory.
    ''' </summary>
    Private Shared Function SaveStreamToFile(st As Stream, path As String) As Boolean
        Dim fs As New FileStream(path, FileMode.Create, FileAccess.Write)
        Dim br As New BinaryReader(st)
        Dim bw As New BinaryWriter(fs)
        Dim buffer As Byte
        ' Without this rewind the loop would start reading at the end of the stream that was just
        ' written.
        st.Position = 0
        For i As Long = 0 To st.Length - 1
            buffer = br.ReadByte()
            bw.Write(buffer)
        Next i
        ' Closing the reader also closes the source stream, and closing the writer flushes and
        ' closes the file. Both happen only when every byte was copied without an exception.
        br.Close()
        bw.Close()
    End Function

    ''' <summary>
    ''' Resolves a key the same way as GetRange but also reports what kind of target it hit. A
    ''' defined name sets IsNamedRange, a sheet name sets IsWorksheet and yields the sheet's used
    ''' range as it is, and a "Sheet!Address" key gets a plain summary. Any failure in the reference
    ''' path returns a wrapper whose Range and Summary are both Nothing.
    ''' </summary>
    Private Function GetWrappedRange(key As String) As WrappedSSGearRange
        Try
            ' The lock is released in the outer Finally on every return path, including the early
            ' returns below.
            _internalWorkbook.WorkbookSet.GetLock()
            Dim item As SpreadsheetGear.IName = Nothing

            'get a named range
            item = _internalWorkbook.Names.Item(key)
            ' Defined names are checked before sheet names, so a name that equals a worksheet name
            ' resolves to the name's range.
            If item IsNot Nothing Then
                Dim ret As New WrappedSSGearRange(item.RefersToRange)
                ret.Summary = GetRangeSummary(item.RefersToRange, key)
                ret.Summary.IsNamedRange = True
                Return ret
            End If

            'get a worksheet used range
            Dim sheet = _internalWorkbook.Worksheets(key)
            ' Unlike GetRange, the used range is not extended back to A1 here. SaveRangeItem
            ' clears it and rebuilds an A1-anchored block through GetWorksheetRangeItem.
            If sheet IsNot Nothing Then
                Dim ret As New WrappedSSGearRange(sheet.UsedRange)
                ret.Summary = GetRangeSummary(sheet.UsedRange, key)
                ret.Summary.IsWorksheet = True
                Return ret
            End If

            'get a worksheet range
            Try
                Dim ssgearRange As SpreadsheetGear.IRange
                ' Only "Sheet!Address" keys are handled from here on. The segment after the first
                ' "!" is passed unchanged to Worksheet.Range, and single quotes are removed from
                ' the sheet name before lookup.
                If key.Contains("!") Then
                    Dim sheetName As String = Split(key, "!")(0)
                    Dim rangeR1C1 As String = Split(key, "!")(1)

                    sheet = _internalWorkbook.Worksheets(Strings.Replace(sheetName, "'", ""))
                    ' External-style names are reduced to the sheet part. For
                    ' "'[Book.xlsx]Data'!A1:B2" the lookup first tries "[Book.xlsx]Data", then
                    ' takes "Data'" after the "]" and strips the quote to find sheet "Data".
                    If sheet Is Nothing AndAlso sheetName.Contains("]") Then
                        sheetName = Split(sheetName, "]")(1)
                        sheet = _internalWorkbook.Worksheets(Strings.Replace(sheetName, "'", ""))
                    End If

                    ssgearRange = sheet.Range(rangeR1C1)
                Else
                    ' A key with no "!" that is neither a name nor a sheet gives a Nothing range,
                    ' and GetRangeSummary then returns a Nothing summary.
                    ssgearRange = Nothing
                End If


                Dim ret As New WrappedSSGearRange(ssgearRange)
                ret.Summary = GetRangeSummary(ssgearRange, key)
                Return ret

            Catch ex As Exception
                ' Reached when the sheet is still Nothing or the address does not parse; the
                ' caller then sees a Nothing range.
                Return New WrappedSSGearRange(Nothing)
            End Try

        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try

    End Function

    ''' <summary>
    ''' Resolves a key to a range in this order: a defined name, a worksheet name, then a
    ''' "Sheet!Address" reference. It returns Nothing when none matches and swallows all errors. For
    ''' a worksheet key the result runs from A1 to the end of the used range, so offsets used by the
    ''' other methods are counted from A1.
    ''' </summary>
    Public Function GetRange(key As String) As SpreadsheetGear.IRange

        Dim ret As SpreadsheetGear.IRange = Nothing

        Try
            _internalWorkbook.WorkbookSet.GetLock()

            Dim item As SpreadsheetGear.IName = Nothing

            'get a named range
            item = _internalWorkbook.Names.Item(key)
            If item IsNot Nothing Then
                ret = item.RefersToRange
                Return ret
            End If

            'get a worksheet used range
            Dim sheet = _internalWorkbook.Worksheets(key)
            If sheet IsNot Nothing Then
                ret = sheet.UsedRange
                ' Row and Column are zero-based, so negative offsets reach back to A1. A used
                ' range C4:E10 has Row 3, Column 2, 7 rows and 3 columns, and Cells(-3, -2, 6, 2)
                ' relative to C4 gives A1:E10.
                If ret.Cells.Row <> 0 Or ret.Cells.Column <> 0 Then
                    Dim a As Integer = -1 * ret.Cells.Row
                    Dim b As Integer = -1 * ret.Cells.Column
                    ret = ret.Cells(a, b, ret.RowCount - 1, ret.ColumnCount - 1)
                End If
            Else
                'get a worksheet range
                Try
                    ' Only reached when the key is not a worksheet name. A key that is not a name,
                    ' not a sheet and has no "!" leaves ret as Nothing.
                    If key.Contains("!") Then
                        Dim sheetName As String = Split(key, "!")(0)
                        Dim rangeR1C1 As String = Split(key, "!")(1)

                        sheet = _internalWorkbook.Worksheets(Strings.Replace(sheetName, "'", ""))
                        If sheet Is Nothing AndAlso sheetName.Contains("]") Then
                            sheetName = Split(sheetName, "]")(1)
                            sheet = _internalWorkbook.Worksheets(Strings.Replace(sheetName, "'", ""))
                        End If

                        ret = sheet.Range(rangeR1C1)
                    End If

                Catch ex As Exception
                End Try
            End If
        Catch
        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Returns the whole sheet row at a zero-based offset from the top of the resolved range, or
    ''' Nothing when the key does not resolve. The offset is not checked against the range's height.
    ''' For range B5:D9 and row 2, the result is all of sheet row 7.
    ''' </summary>
    Public Function GetRangeRow(key As String, row As Long) As SpreadsheetGear.IRange
        Dim ret As SpreadsheetGear.IRange = Nothing

        Try
            ret = GetRange(key)
            If ret IsNot Nothing Then
                Try
                    _internalWorkbook.WorkbookSet.GetLock()
                    ret = ret.Rows(row, 0).EntireRow
                Catch
                Finally
                    _internalWorkbook.WorkbookSet.ReleaseLock()
                End Try
            End If
        Catch
            ret = Nothing
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Returns the single cell at zero-based row and column offsets from the top-left of the
    ''' resolved range. GetRange takes and releases the lock again inside this locked block. Any
    ''' exception yields Nothing.
    ''' </summary>
    Public Function GetRangeCell(key As String, row As Long, column As Long) As SpreadsheetGear.IRange
        Dim ret As SpreadsheetGear.IRange = Nothing

        Try
            _internalWorkbook.WorkbookSet.GetLock()
            ret = GetRange(key)
            If ret IsNot Nothing Then
                ret = ret.Cells(row, column)
            End If
        Catch
            ret = Nothing
        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Resolves the key through GetRange, so worksheet keys are summarized from A1 rather than from
    ''' the used range's first cell.
    ''' </summary>
    Public Function GetRangeSummary(key As String) As RangeSummary Implements IWorkbook.GetRangeSummary

        Dim rng As SpreadsheetGear.IRange = GetRange(key)
        Return GetRangeSummary(rng, key)

    End Function

    ''' <summary>
    ''' Builds a RangeSummary from the range's zero-based top-left Row and Column, its row and
    ''' column counts and its sheet name. It returns Nothing for a Nothing range, and also Nothing
    ''' when reading any of these properties fails.
    ''' </summary>
    Private Function GetRangeSummary(rng As SpreadsheetGear.IRange, Optional name As String = "") As RangeSummary
        If rng Is Nothing Then
            Return Nothing
        End If

        Dim ret As RangeSummary = Nothing

        Try
            _internalWorkbook.WorkbookSet.GetLock()

            Dim columns, rows, c, r As Integer
            Dim sheetname As String = ""
            c = rng.Column
            r = rng.Row
            columns = rng.ColumnCount
            rows = rng.RowCount
            sheetname = rng.Worksheet.Name
            ret = New RangeSummary(name, r, c, rows, columns, sheetname)

        Catch
        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Copies the whole resolved range into a RangeItem, with style items only when
    ''' includeFormatting is True; returns Nothing when the key does not resolve.
    ''' </summary>
    Public Function GetRangeItem(key As String, Optional includeFormatting As Boolean = False) As RangeItem Implements IWorkbook.GetRangeItem

        Dim rng As SpreadsheetGear.IRange = GetRange(key)
        If rng Is Nothing Then
            Return Nothing
        End If

        Return CreateRangeItem(key, rng, includeFormatting)

    End Function

    ''' <summary>
    ''' selectedRows and selectedColumns hold absolute zero-based sheet indices, not offsets into
    ''' the range. Rows or columns missing from them are left out of the item.
    ''' </summary>
    Public Function GetRangeItem(key As String, selectedRows As Collection(Of Integer), selectedColumns As Collection(Of Integer), Optional includeFormatting As Boolean = False) As RangeItem Implements IWorkbook.GetRangeItem

        Dim rng As SpreadsheetGear.IRange = GetRange(key)
        If rng Is Nothing Then
            Return Nothing
        End If

        Return CreateRangeItem(key, rng, selectedRows, selectedColumns, includeFormatting)

    End Function

    ''' <summary>
    ''' Copies one entire sheet row, chosen by offset from the range top, but keeps key as the item
    ''' ID. Writing it back to the same row therefore needs the SaveRangeItem overload that takes
    ''' the same row.
    ''' </summary>
    Public Function GetRangeItem(key As String, row As Long, Optional includeFormatting As Boolean = False) As RangeItem Implements IWorkbook.GetRangeItem

        Dim rng As SpreadsheetGear.IRange = GetRangeRow(key, row)
        If rng Is Nothing Then
            Return Nothing
        End If

        Return CreateRangeItem(key, rng, includeFormatting)

    End Function

    ''' <summary>
    ''' Copies a single cell at the given offsets. Like the row form, the item keeps the whole-range
    ''' key as its ID, and SaveRangeItem(rangeItem, row, column) is the matching write-back.
    ''' </summary>
    Public Function GetRangeItem(key As String, row As Long, column As Long, Optional includeFormatting As Boolean = False) As RangeItem Implements IWorkbook.GetRangeItem

        Dim rng As SpreadsheetGear.IRange = GetRangeCell(key, row, column)
        If rng Is Nothing Then
            Return Nothing
        End If

        Return CreateRangeItem(key, rng, includeFormatting)

    End Function

    ''' <summary>
    ''' Builds a RangeItem by walking every cell of the range and keeping the selected ones. It
    ''' records column metadata, row classes, formulas, values, alignment, display text, number
    ''' formats and, when asked, cell styles. Number formats and styles are deduplicated into
    ''' per-item collections, and cells refer to them by generated IDs. Any exception stops the
    ''' walk, but the partly filled item is still returned, wired to NotifyUpdateDataItem.
    ''' </summary>
    Private Function CreateRangeItem(key As String, range As SpreadsheetGear.IRange, selectedRows As Collection(Of Integer), selectedColumns As Collection(Of Integer), Optional includeFormatting As Boolean = False) As RangeItem

        Dim item As New RangeItem(key)
        ' Reading CurrencySymbol may itself resolve the PS_currencysymbol name the first time it
        ' is used.
        item.DefaultCurrencySymbol = CurrencySymbol

        Dim row As Row
        Dim stylitems As New Dictionary(Of String, StyleItem)
        Dim numberFormatItems As New Dictionary(Of String, Renvetro.Data.Styles.NumberFormatItem)

        Try
            _internalWorkbook.WorkbookSet.GetLock()
            item.StartRow = range.Row
            item.StartColumn = range.Column

            Try
                ' A failure while reading column widths or labels leaves Columns as it was and
                ' does not stop the row walk.
                item.Columns = CreateRangeItemColumns(range, selectedColumns)
            Catch ex As Exception
            End Try

            Dim maxRows As Integer = range.Rows.Count - 1
            Dim maxColumns As Integer = range.Columns.Count - 1
            Dim startRow As Integer = range.Row
            Dim startColumn As Integer = range.Column

            For r As Integer = 0 To maxRows
                ' Converts the relative index to an absolute sheet row. For a range starting at
                ' zero-based row 5, r = 2 is kept only if 7 is in selectedRows.
                If selectedRows.Contains(r + startRow) Then
                    row = item.Rows.Add()
                    row.IsHidden = range(r, 0).EntireRow.Hidden

                    'apply row styles
                    Select Case r
                        ' The range's own first row is classed TableFirstRow whenever it is
                        ' selected, without looking at its formatting. Every other kept row is
                        ' classified by its first cell.
                        Case 0
                            row.ClassStyleID = "TableFirstRow"
                        Case Else
                            ApplyRowStyleAttributes(row, range(r, 0))
                    End Select

                    For c As Integer = 0 To maxColumns
                        If selectedColumns.Contains(c + startColumn) Then

                            ' The default indexer takes offsets relative to the range's top-left
                            ' cell, both zero-based.
                            Dim wsCell As SpreadsheetGear.IRange = range(r, c)
                            Dim cell As Cell = row.Cells.Add()

                            ' Empty sheet cells still get a Cell in the item, so positions stay
                            ' aligned with the columns, but they carry no formula or value.
                            If Not wsCell.Value Is Nothing Then

                                ' Formulas are stored without the leading "=", so "=A1+B2" becomes
                                ' "A1+B2". SaveRangeItemSub adds the "=" back when writing.
                                If wsCell.Formula.StartsWith("=") Then
                                    Dim f As String = wsCell.Formula
                                    cell.Formula = Right(f, Len(f) - 1)
                                End If

                                cell.Value = wsCell.Value
                                ' Alignment is recorded only for text values, and only when they
                                ' are centered or right-aligned. Other alignments leave Align
                                ' unset.
                                If wsCell.Value IsNot Nothing AndAlso TypeOf wsCell.Value Is String Then
                                    Select Case wsCell.HorizontalAlignment
                                        Case SpreadsheetGear.HAlign.Center
                                            cell.Align = "center"
                                        Case SpreadsheetGear.HAlign.Right
                                            cell.Align = "right"
                                    End Select
                                End If
                            End If

                            ' FormattedText is stored only when the sheet's displayed text differs
                            ' from the Text the new cell reports, such as a number shown with a
                            ' currency symbol or separators.
                            If cell.Text <> wsCell.Text Then
                                cell.FormattedText = wsCell.Text
                            End If

                            'number formats
                            Dim nf As String = "General"
                            ' Only the first section of a numeric cell's format decides whether it
                            ' counts as General. Text and empty cells are always treated as
                            ' General and get no format ID.
                            If IsNumeric(wsCell.Value) Then
                                nf = Split(wsCell.NumberFormat, ";")(0)
                            End If
                            Select Case nf
                                Case "General", "@"
                                    cell.NumberFormatId = Nothing
                                Case Else
                                    ' The full format string, with all its sections, is what is
                                    ' stored and used as the dedupe key. For example,
                                    ' "#,##0;(#,##0)" is judged by "#,##0" but saved whole.
                                    nf = wsCell.NumberFormat
                                    If numberFormatItems.ContainsKey(nf) Then
                                        cell.NumberFormatId = numberFormatItems(nf).ID
                                    Else
                                        ' & binds looser than +, so IDs run "nf1", "nf2" and so
                                        ' on, in order of first appearance within this item.
                                        Dim item2 As New NumberFormatItem("nf" & numberFormatItems.Count + 1, nf)
                                        numberFormatItems.Add(nf, item2)
                                        cell.NumberFormatId = item2.ID
                                    End If
                            End Select

                            If includeFormatting Then
                                'cell styles
                                Dim si As StyleItem = GetCellStyle(wsCell)
                                ' The serialized style is the dedupe key. Every candidate carries
                                ' the same placeholder ID when it is serialized, so cells with
                                ' identical font, colors and borders share one "sN" ID, numbered
                                ' like the format IDs.
                                Dim key2 As String = si.Serialize()
                                If stylitems.ContainsKey(key2) Then
                                    cell.StyleId = stylitems(key2).ID
                                Else
                                    si.ID = "s" & stylitems.Count + 1
                                    stylitems.Add(key2, si)
                                    cell.StyleId = si.ID
                                End If
                            End If
                        End If
                    Next
                End If
            Next

            ' Set after the walk, so the last kept row overrides whatever class it got above. A
            ' single-row item therefore ends up TableLastRow, not TableFirstRow.
            If item.Rows.Count > 0 Then
                item.Rows(item.Rows.Count - 1).ClassStyleID = "TableLastRow"
            End If

            'add number formats to range item
            If numberFormatItems.Count > 0 Then
                ' NumberFormats and Styles are assigned only when something was collected, so an
                ' item without them keeps whatever its constructor left.
                item.NumberFormats = New NumberFormatCollection
                For Each itm In numberFormatItems.Values
                    item.NumberFormats.Add(itm)
                Next
            End If


            'add styles to range item
            If stylitems.Count > 0 Then
                item.Styles = New StyleCollection
                For Each itm In stylitems.Values
                    item.Styles.Add(itm)
                Next
            End If

        Catch ex As Exception
        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try

        ' Added after the lock is released. From here on, the item's save, revert and cache
        ' actions come back to NotifyUpdateDataItem.
        AddHandler item.UpdateDataItem, AddressOf NotifyUpdateDataItem

        Return item
    End Function

    ''' <summary>
    ''' Selects every row and column of the range, so the main overload keeps every cell. A range at
    ''' zero-based row 2 with 3 rows yields rows {2, 3, 4}.
    ''' </summary>
    Private Function CreateRangeItem(key As String, range As SpreadsheetGear.IRange, Optional includeFormatting As Boolean = False) As RangeItem

        Dim rows, cols As Collection(Of Integer)

        rows = New Collection(Of Integer)
        For r As Integer = range.Row To range.Row + range.RowCount - 1
            rows.Add(r)
        Next

        cols = New Collection(Of Integer)
        For c As Integer = range.Column To range.Column + range.ColumnCount - 1
            cols.Add(c)
        Next

        Return CreateRangeItem(key, range, rows, cols, includeFormatting)
    End Function

    ''' <summary>
    ''' Captures the font name, size, bold and italic, the font and fill colors as HTML color
    ''' strings, and the four edge borders. Alignment and number format are not part of the style.
    ''' The ID is a placeholder that CreateRangeItem replaces.
    ''' </summary>
    Private Function GetCellStyle(ByRef cell As SpreadsheetGear.IRange) As StyleItem

        Dim item As New StyleItem
        With item
            .ID = "tempid"

            .Font = New StyleFont(cell.Font.Name, cell.Font.Size, cell.Font.Bold, cell.Font.Italic)

            .ForeColor = ColorTranslator.ToHtml(cell.Font.Color)
            .BackColor = ColorTranslator.ToHtml(cell.Interior.Color)
            .Borders = CreateCellStyleBorders(cell.Borders)

        End With

        Return item
    End Function

    ''' <summary>
    ''' Maps defined left, center and right horizontal alignment to the Middle* values; any other
    ''' case returns the enum's default value.
    ''' </summary>
    Private Function CreateCellStyleAlignment(ByRef cell As SpreadsheetGear.IRange) As AlignmentEnumClass

        If cell.HorizontalAlignmentDefined Then
            Select Case cell.HorizontalAlignment
                Case SpreadsheetGear.HAlign.Center
                    Return AlignmentEnumClass.MiddleCenter
                Case SpreadsheetGear.HAlign.Left
                    Return AlignmentEnumClass.MiddleLeft
                Case SpreadsheetGear.HAlign.Right
                    Return AlignmentEnumClass.MiddleRight
            End Select
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Copies weight, line style and HTML color for the bottom, left, right and top edges only.
    ''' ApplyCellStyleBorders reads the same four edges back.
    ''' </summary>
    Private Function CreateCellStyleBorders(rangeBorders As SpreadsheetGear.IBorders) As StyleBorders
        Dim item As New StyleBorders

        With item
            .EdgeBottom.Weight = rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeBottom).Weight
            .EdgeBottom.LineStyle = rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle
            .EdgeBottom.Color = ColorTranslator.ToHtml(rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeBottom).Color)

            .EdgeLeft.Weight = rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeLeft).Weight
            .EdgeLeft.LineStyle = rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeLeft).LineStyle
            .EdgeLeft.Color = ColorTranslator.ToHtml(rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeLeft).Color)

            .EdgeRight.Weight = rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeRight).Weight
            .EdgeRight.LineStyle = rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeRight).LineStyle
            .EdgeRight.Color = ColorTranslator.ToHtml(rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeRight).Color)

            .EdgeTop.Weight = rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeTop).Weight
            .EdgeTop.LineStyle = rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeTop).LineStyle
            .EdgeTop.Color = ColorTranslator.ToHtml(rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeTop).Color)

        End With

        Return item
    End Function

    ''' <summary>
    ''' Classifies a row by a single cell. Non-bold rows get no class. Bold rows whose fill ARGB
    ''' equals header1Argb or header2Argb become TableHeader1 or TableHeader2. Other bold rows become
    ''' TableSubtotal when the EdgeTop border has a line style, its color is not "Transparent",
    ''' and the cell's text is not empty. Any failure leaves ClassStyleID unchanged.
    ''' </summary>
    Private Sub ApplyRowStyleAttributes(ByRef newRow As IRow, range As SpreadsheetGear.IRange)
        Try
            Dim cn As String = Nothing
            Dim header2Argb As Integer
            Dim header1Argb As Integer
            Dim hasBottomBorder As Boolean

            header2Argb = Color.Silver.ToArgb()
            header1Argb = Color.Black.ToArgb()

            If range.Font.Bold Then
                hasBottomBorder = False
                ' The header checks need a defined fill. When the fill has no defined color, a
                ' bold row can only become a subtotal.
                If range.Interior.ColorDefined() Then

                    ' Compares full ARGB values, so only exactly black or exactly silver fills
                    ' match the two header classes.
                    Select Case range.Interior.Color.ToArgb()
                        Case header1Argb
                            cn = "TableHeader1"
                        Case header2Argb
                            cn = "TableHeader2"
                        Case Else
                            ' If the top border's color is undefined, its defined line style alone
                            ' decides. If the color is defined, it must not be named Transparent.
                            If range.Borders.Item(SpreadsheetGear.BordersIndex.EdgeTop).ColorDefined() Then
                                If range.Borders.Item(SpreadsheetGear.BordersIndex.EdgeTop).Color.Name <> "Transparent" Then
                                    hasBottomBorder = range.Borders.Item(SpreadsheetGear.BordersIndex.EdgeTop).LineStyleDefined
                                End If
                            Else
                                hasBottomBorder = range.Borders.Item(SpreadsheetGear.BordersIndex.EdgeTop).LineStyleDefined
                            End If
                    End Select
                Else
                    hasBottomBorder = range.Borders.Item(SpreadsheetGear.BordersIndex.EdgeTop).LineStyleDefined

                End If
                If hasBottomBorder = True Then
                    If Not range.Text Is Nothing Then
                        If range.Text <> "" Then cn = "TableSubtotal"
                    End If
                End If
            End If

            newRow.ClassStyleID = cn
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds one column entry per selected column, with its hidden flag, width in points, width in
    ''' characters and a label. selectedColumns holds absolute zero-based sheet columns, matched as
    ''' i plus the range's first column.
    ''' </summary>
    Private Function CreateRangeItemColumns(range As SpreadsheetGear.IRange, selectedColumns As Collection(Of Integer)) As ColumnCollection
        Dim cc As New ColumnCollection

        Dim rngColumn As Integer = range.Column
        Dim columnCount As Long = range.Columns.Count - 1

        For i As Long = 0 To columnCount
            If selectedColumns.Contains(i + rngColumn) Then

                Dim rng As SpreadsheetGear.IRange
                rng = range(0, CInt(i))

                With cc.Add
                    .IsHidden = rng.EntireColumn.Hidden
                    .Width = rng.EntireColumn.Width
                    .WidthInChars = rng.EntireColumn.ColumnWidth
                    Try
                        ' A label is sought only when the range starts at zero-based row 2 or
                        ' further down. The cell just above the first row is used if it holds
                        ' non-numeric text; otherwise the text at zero-based sheet row 1 of that
                        ' column is used. Errors leave the label unset.
                        If rng.Row > 1 Then

                            If rng.Item(-1, 0).Text <> "" AndAlso Not IsNumeric(rng.Item(-1, 0).Text) Then
                                .ColumnLabel = rng.Item(-1, 0).Text
                            Else
                                .ColumnLabel = rng.WorkSheet.Cells(1, rng.Column).Text
                            End If

                        End If
                    Catch
                    End Try

                End With
            End If
        Next

        Return cc
    End Function

    ''' <summary>
    ''' Writes an item back to the range named by its ID. For a worksheet key, the used range is
    ''' first cleared and replaced by an A1-based block the size of the item. When row counts
    ''' differ, only IDs starting with "db_" are resized, through DeleteCommand or InsertCommand
    ''' with the table definition supplied by GetTableDef handlers; any other mismatch throws.
    ''' </summary>
    Public Sub SaveRangeItem(rangeItem As RangeItem) Implements IWorkbook.SaveRangeItem
        Dim range As SpreadsheetGear.IRange

        Dim item As WrappedSSGearRange = GetWrappedRange(rangeItem.ID)

        'handle worksheets
        If item.Summary IsNot Nothing Then
            If item.Summary.IsWorksheet Then
                range = GetWorksheetRangeItem(rangeItem, item.Range)
            Else
                range = item.Range
            End If
        Else
            range = item.Range
        End If

        If range Is Nothing Then
            Throw New Exception("SaveRangeItem error: range not found.")
        End If

        If range.Rows.Count <> rangeItem.Rows.Count Then

            'same range but not the same number of rows. Check if it is a known dynamic range, and inserts/removes are available
            If rangeItem.ID.StartsWith("db_", StringComparison.OrdinalIgnoreCase) Then
                ' A positive value means the item has more rows than the sheet. An item of 12 rows
                ' against a 10-row range gives 2 rows to insert, and -3 would delete 3. After
                ' resizing, the range is looked up again by ID, because the change alters its
                ' extent.
                Dim rows As Integer = rangeItem.Rows.Count - range.Rows.Count
                Dim expectedRange As SpreadsheetGear.IRange

                'raise event to get definition
                Dim e As New Renvetro.Tables.GetDefinitionEventArgs(rangeItem.ID)
                ' Handlers fill e.Definition. Without one, d is Nothing and is passed on as it is.
                RaiseEvent GetTableDef(Me, e)
                Dim d As TableDefinition = e.Definition

                Select Case rows
                    Case Is < 0
                        DeleteCommand.DeleteRows(rangeItem, Math.Abs(rows), d, Me)

                    Case Is > 0

                        'special case
                        If rangeItem.ID = "db_income_range_cat3" AndAlso rangeItem.Context = "wizard" Then
                            ' For this one ID in the "wizard" context, the insertion point is the
                            ' last cell of the range's first column, and InsertAsLastRowInRange is
                            ' used instead of InsertRows.
                            expectedRange = range.Cells(range.RowCount - 1, 0, range.RowCount - 1, 0)
                            InsertCommand.InsertAsLastRowInRange(expectedRange, Math.Abs(rows), d, Me)
                        Else
                            InsertCommand.InsertRows(rangeItem, Math.Abs(rows), d, Me)
                        End If
                End Select
                'recheck the range item
                range = GetRange(rangeItem.ID)
            Else
                ' Reached only for IDs without the "db_" prefix.
                Throw New Exception("SaveRangeItem error: Target range row count does not equal rangeItem row count.")
            End If
        End If

        ' The row count is not checked again after resizing. SaveRangeItemSub limits itself to the
        ' rows and cells the item has.
        SaveRangeItemSub(rangeItem, range)

    End Sub

    ''' <summary>
    ''' Writes the item back using a caller-supplied definition, and resizes any mismatched range
    ''' regardless of its ID. All errors inside the Try are swallowed, including the mismatch
    ''' exception thrown below, so a failed save is silent to the caller.
    ''' </summary>
    Public Sub SaveRangeItem(rangeItem As RangeItem, tableDefinition As TableDefinition) Implements IWorkbook.SaveRangeItem
        Dim previousOverwriteLockedCells As Boolean = False
        Dim range As SpreadsheetGear.IRange
        ' For this definition type, locked cells are written too, and the range comes from the
        ' definition's Title. That range is cleared and replaced by an A1-based block sized to the
        ' item.
        If TypeOf tableDefinition Is ClassicUserDefinedTableDefinition Then
            'special case forces save
            previousOverwriteLockedCells = OverwriteLockedCells
            OverwriteLockedCells = True
            'special case worksheet range
            range = GetRange(tableDefinition.Title)
            range = GetWorksheetRangeItem(rangeItem, range)
        Else
            range = GetRange(rangeItem.ID)
        End If

        Try
            If range Is Nothing Then
                Return
            End If

            If range.Rows.Count <> rangeItem.Rows.Count Then
                'same range but not the same number of rows. Check if is can handle growing/shrinking ranges to match rangeItem
                Dim rows As Integer = rangeItem.Rows.Count - range.Rows.Count
                Select Case rows
                    Case Is < 0
                        DeleteCommand.DeleteRows(rangeItem, Math.Abs(rows), tableDefinition, Me)
                    Case Is > 0
                        InsertCommand.InsertRows(rangeItem, Math.Abs(rows), tableDefinition, Me)
                End Select
                'recheck the range item
                range = GetRange(rangeItem.ID)
            End If

            ' The range is looked up again by the item ID after resizing, and a remaining mismatch
            ' stops the save before any cell is written.
            If range.Rows.Count <> rangeItem.Rows.Count Then
                Throw New Exception("SaveRangeItem error: Target range row count does not equal rangeItem row count.")
            End If

            SaveRangeItemSub(rangeItem, range, tableDefinition)
        Catch ex As Exception
        End Try

        ' Restores the flag saved above.
        If TypeOf tableDefinition Is ClassicUserDefinedTableDefinition Then
            OverwriteLockedCells = previousOverwriteLockedCells
        End If
    End Sub


    ''' <summary>
    ''' Writes the item into the entire sheet row at the given offset from the range top, matching
    ''' GetRangeItem(key, row). Throws when the key does not resolve.
    ''' </summary>
    Public Sub SaveRangeItem(rangeItem As RangeItem, row As Long) Implements IWorkbook.SaveRangeItem
        Dim range As SpreadsheetGear.IRange = GetRangeRow(rangeItem.ID, row)
        If range Is Nothing Then
            Throw New Exception("Range not found in workbook: " & rangeItem.ID)
        End If

        SaveRangeItemSub(rangeItem, range)
    End Sub

    ''' <summary>
    ''' Writes the item into the single cell at the given offsets; throws when the key does not
    ''' resolve.
    ''' </summary>
    Public Sub SaveRangeItem(rangeItem As RangeItem, row As Long, column As Long) Implements IWorkbook.SaveRangeItem
        Dim range As SpreadsheetGear.IRange = GetRangeCell(rangeItem.ID, row, column)
        If range Is Nothing Then
            Throw New Exception("Range not found in workbook: " & rangeItem.ID)
        End If

        SaveRangeItemSub(rangeItem, range)
    End Sub

    ''' <summary>
    ''' Copies column widths, formulas or values, styles and number formats from the item into the
    ''' range, cell by cell, under the workbook set's lock. Sheet protection is switched off for the
    ''' duration and restored in Finally. Locked cells are skipped unless OverwriteLockedCells is
    ''' True.
    ''' </summary>
    Private Sub SaveRangeItemSub(rangeItem As RangeItem, range As SpreadsheetGear.IRange, Optional tableDefinition As TableDefinition = Nothing)

        Dim wasProtected As Boolean = False

        ' For IDs starting with "db" or "ps", in any case, the item's number formats are validated
        ' against the workbook set's culture, and ClearNumberFormats is called when validation
        ' fails.
        If rangeItem.ID IsNot Nothing AndAlso (rangeItem.ID.StartsWith("db", StringComparison.CurrentCultureIgnoreCase) Or rangeItem.ID.StartsWith("ps", StringComparison.CurrentCultureIgnoreCase)) Then
            Try
                _internalWorkbook.WorkbookSet.GetLock()
                If Not rangeItem.ValidateNumberFormats(_internalWorkbook.WorkbookSet.Culture) Then
                    rangeItem.ClearNumberFormats()
                End If
            Catch
            Finally
                _internalWorkbook.WorkbookSet.ReleaseLock()
            End Try
        End If

        Try
            _internalWorkbook.WorkbookSet.GetLock()

            ' Protection is lifted so values and formats can be written, and the original state is
            ' restored in Finally even after an error.
            wasProtected = range.Worksheet.ProtectContents
            range.Worksheet.ProtectContents = False

            ' The loop bounds are the zero-based last indices of the target range, cut down when
            ' the item has fewer rows or, judged by its first row, fewer cells.
            Dim rows As Long = range.Rows.Count - 1
            If rows > rangeItem.Rows.Count Then
                'special case
                rows = rangeItem.Rows.Count - 1
            End If
            Dim cols As Long = range.Columns.Count - 1

            Try
                ' Reading the first row throws when the item has no rows. The catch keeps the
                ' range's own column bound in that case.
                If cols > rangeItem.Rows(0).Cells.Count Then
                    'another special case.
                    cols = rangeItem.Rows(0).Cells.Count - 1
                End If
            Catch
            End Try

            If cols >= 0 Then
                Try
                    For c As Integer = 0 To cols
                        If c <= rangeItem.Columns.Count - 1 Then
                            ' WidthInChars takes priority over Width. A width of 67 points with no
                            ' character width becomes 67 / 6.7 = 10 characters. Widths of zero
                            ' leave the sheet column as it is.
                            If rangeItem.Columns(c).WidthInChars <> 0 Then
                                range.Cells(0, c).ColumnWidth = rangeItem.Columns(c).WidthInChars
                            ElseIf rangeItem.Columns(c).Width <> 0 Then
                                range.Cells(0, c).ColumnWidth = rangeItem.Columns(c).Width / 6.7 'conversion from points to character width
                            End If
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If

            For r As Integer = 0 To rows
                For c As Integer = 0 To cols
                    Try
                        ' Both sides are indexed by the same zero-based offsets, so item row r,
                        ' cell c lands in range cell r, c.
                        Dim rngCell As SpreadsheetGear.IRange = range.Cells(r, c)
                        Dim rangeItemCell As Cell = rangeItem.Rows(r).Cells(c)
                        ' Locked cells are left untouched unless OverwriteLockedCells is set. The
                        ' style and number format of such cells are skipped too.
                        If (OverwriteLockedCells) Or (Not rngCell.Locked) Then
                            'set value
                            If rangeItemCell.Formula IsNot Nothing Then
                                If rangeItemCell.Formula = "<PreserveFormula/>" Then
                                    'preserve formula
                                    'used for interpreting dynamic data in a table when saving - but leaving formula intact
                                Else
                                    Try
                                        ' A formula that the workbook rejects is retried with list
                                        ' separators swapped, so "SUM(A1;A2)" is tried again as
                                        ' "SUM(A1,A2)".
                                        rngCell.Formula = "=" & rangeItemCell.Formula
                                    Catch ex As Exception
                                        Try
                                            rngCell.Formula = "=" & rangeItemCell.Formula.Replace(";", ",")
                                        Catch ex2 As Exception
                                            Try
                                                ' The last attempt rewrites the item's own formula,
                                                ' commas to semicolons, then writes it with periods
                                                ' turned into commas. The item keeps the changed
                                                ' text whether or not this write succeeds.
                                                rangeItemCell.Formula = rangeItemCell.Formula.Replace(",", ";")
                                                rngCell.Formula = "=" & rangeItemCell.Formula.Replace(".", ",")
                                            Catch ex3 As Exception
                                            End Try
                                        End Try
                                    End Try
                                End If
                            Else
                                ' Cells with neither a formula nor a value keep whatever the sheet
                                ' already holds.
                                If rangeItemCell.Value IsNot Nothing Then
                                    rngCell.Value = rangeItemCell.Value
                                End If
                            End If

                            'style
                            Try
                                ' StyleId looks up a style in the item's own Styles. An unknown ID
                                ' or a missing collection throws here, and only the style step is
                                ' skipped.
                                If rangeItemCell.StyleId <> "" Then
                                    ApplyCellStyle(rngCell, rangeItem.Styles(rangeItemCell.StyleId))
                                End If
                            Catch
                            End Try

                            'number format
                            Try
                                ' Applied after the style because ApplyCellStyle starts with
                                ' ClearFormats, which would otherwise wipe the number format just
                                ' set.
                                If rangeItemCell.NumberFormatId <> "" Then
                                    rngCell.NumberFormat = rangeItem.NumberFormats(rangeItemCell.NumberFormatId).Text
                                End If

                            Catch
                            End Try
                        End If
                    Catch
                        ' Any other error in a cell ends that row's column loop; the next row is
                        ' still processed.
                        Exit For
                    End Try
                Next
            Next

        Catch ex As Exception
        Finally
            Try
                ' Guarded separately so a failure to restore protection does not skip releasing
                ' the lock.
                range.Worksheet.ProtectContents = wasProtected
            Catch ex As Exception
            End Try

            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try

    End Sub

    ''' <summary>
    ''' Resets all formats of the cell, then sets font name, bold, italic, size and color, the fill
    ''' color and the four edges. An error partway through leaves the cell with the properties set
    ''' so far.
    ''' </summary>
    Private Sub ApplyCellStyle(ByRef cell As SpreadsheetGear.IRange, cellStyle As StyleItem)

        cell.ClearFormats()

        Try
            cell.Font.Name = cellStyle.Font.Name
            cell.Font.Bold = cellStyle.Font.Bold
            cell.Font.Italic = cellStyle.Font.Italic
            cell.Font.Size = cellStyle.Font.Size
            cell.Font.Color = ColorTranslator.FromHtml(cellStyle.ForeColor)
            ' Transparent marks "no fill", so the interior stays as ClearFormats left it. The same
            ' marker skips border colors below.
            If cellStyle.BackColor <> "Transparent" Then
                cell.Interior.Color = ColorTranslator.FromHtml(cellStyle.BackColor)
            End If
            ApplyCellStyleBorders(cell.Borders, cellStyle.Borders)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Sets weight and line style on each of the four edges from the style, and sets the color only
    ''' when it is not "Transparent". The first error stops the remaining edges.
    ''' </summary>
    Private Sub ApplyCellStyleBorders(rangeBorders As SpreadsheetGear.IBorders, cellStyleBorders As StyleBorders)
        Try
            With rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeBottom)
                .Weight = cellStyleBorders.EdgeBottom.Weight
                .LineStyle = cellStyleBorders.EdgeBottom.LineStyle
                If cellStyleBorders.EdgeBottom.Color <> "Transparent" Then
                    .Color = ColorTranslator.FromHtml(cellStyleBorders.EdgeBottom.Color)
                End If
            End With

            With rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeLeft)
                .Weight = cellStyleBorders.EdgeLeft.Weight
                .LineStyle = cellStyleBorders.EdgeLeft.LineStyle
                If Not cellStyleBorders.EdgeLeft.Color = "Transparent" Then
                    .Color = ColorTranslator.FromHtml(cellStyleBorders.EdgeLeft.Color)
                End If
            End With

            With rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeRight)
                .Weight = cellStyleBorders.EdgeRight.Weight
                .LineStyle = cellStyleBorders.EdgeRight.LineStyle
                If Not cellStyleBorders.EdgeRight.Color = "Transparent" Then
                    .Color = ColorTranslator.FromHtml(cellStyleBorders.EdgeRight.Color)
                End If
            End With

            With rangeBorders.Item(SpreadsheetGear.BordersIndex.EdgeTop)
                .Weight = cellStyleBorders.EdgeTop.Weight
                .LineStyle = cellStyleBorders.EdgeTop.LineStyle
                If Not cellStyleBorders.EdgeTop.Color = "Transparent" Then
                    .Color = ColorTranslator.FromHtml(cellStyleBorders.EdgeTop.Color)
                End If
            End With
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Saves to the workbook's current file under the lock. Unlike many methods here, failures are
    ''' rethrown to the caller.
    ''' </summary>
    Public Sub Save() Implements IWorkbook.Save
        Try
            _internalWorkbook.WorkbookSet.GetLock()
            _internalWorkbook.Save()
        Catch ex As Exception
            Throw
        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try
    End Sub

    Public ReadOnly Property FullName As String Implements IWorkbook.FullName
        Get
            Return _internalWorkbook.FullName
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IWorkbook.Name
        Get
            Return _internalWorkbook.Name
        End Get
    End Property

    ''' <summary>
    ''' Hands out the wrapped SpreadsheetGear workbook itself, typed as Object.
    ''' </summary>
    Public ReadOnly Property InternalImplementationObject As Object Implements IWorkbook.InternalImplementationObject
        Get
            Return _internalWorkbook
        End Get
    End Property

    ''' <summary>
    ''' Every event here is raised from this class. GetTableDef is how definitions are obtained,
    ''' while SaveTableItem, MakeDirty, SaveAllTableData and Update announce saves and formatting
    ''' changes to listeners.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements IWorkbook.PropertyChanged

    Public Event ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Implements IWorkbook.ProgressChanged
    Public Event GetTableDef(sender As Object, e As GetDefinitionEventArgs) Implements IWorkbook.GetTableDef
    Public Event SaveTableItem(sender As Object, e As SaveTableItemEventArgs) Implements IWorkbook.SaveTableItem
    Public Event SettingUpdate(sender As Object, e As FactChangedEventArgs) Implements IWorkbook.SettingUpdate
    Public Event SaveAllTableData(sender As Object, e As SaveAllTableDataEventArgs) Implements IWorkbook.SaveAllTableData
    Public Event Update(sender As Object, e As Renvetro.Data.NotifyObserverEventArgs) Implements IWorkbook.Update
    Public Event MakeDirty(sender As Object, message As String) Implements IWorkbook.MakeDirty

    Private _id As String, _internalWorkbook As SpreadsheetGear.IWorkbook

    ''' <summary>
    ''' Created on the first read of Worksheets and reused afterwards.
    ''' </summary>
    Private _worksheets As IWorksheetCollection


    ''' <summary>
    ''' Used by the constructors and SaveTo; other members read the field directly.
    ''' </summary>
    Private Property InternalWorkbook As SpreadsheetGear.IWorkbook
        Get
            Return _internalWorkbook
        End Get
        Set(value As SpreadsheetGear.IWorkbook)
            _internalWorkbook = value
        End Set
    End Property

    ''' <summary>
    ''' Handles actions raised by RangeItems created in this class, and by definitions and settings.
    ''' Save and Revert write a RangeItem back, refresh it from the sheet, then raise SaveTableItem
    ''' or MakeDirty. AddToCache and RemoveFromCache maintain _cachedRangeItems. Definitions save
    ''' themselves through this workbook, and PS_ settings are written into their named cell. All
    ''' exceptions are swallowed.
    ''' </summary>
    Public Sub NotifyUpdateDataItem(sender As Object, ByRef e As Renvetro.Data.UpdateDataItemEventArgs) Implements IWorkbook.NotifyUpdateDataItem

        Try

            If TypeOf e.Item Is RangeItem Then

                Select Case e.Action

                    Case UpdateDataItemAction.Save, UpdateDataItemAction.Revert
                        'special case for interface design imports to market analysis
                        'clears formula cells automatically before saving
                        If e.Action = UpdateDataItemAction.Revert AndAlso CType(e.Item, RangeItem).ID.ToLower = "db_marketanalysis" Then
                            ' On Revert of this ID, formula cells are cleared in the item before
                            ' it is written back.
                            CType(e.Item, RangeItem).ClearCellsWithFormulas()
                        End If

                        'special case for handling growing list of competitors or units
                        Dim affectedRangeItems As New Collection(Of RangeItem)
                        Dim rowDiff As Integer = 0
                        Try
                            ' The sheet's current row count is read by loading the same ID again.
                            ' For example, an item of 6 rows against 4 on the sheet gives rowDiff
                            ' 2.
                            If CType(e.Item, RangeItem).ID.ToLower = "db_sales_units_units" Then
                                Dim rngUnits As RangeItem = GetRangeItem("db_sales_units_units")
                                rowDiff = CType(e.Item, RangeItem).Rows.Count - rngUnits.Rows.Count
                                ' When the list grows, the unit price and unit cost items are
                                ' loaded now, before the save below changes the sheet, and they
                                ' are grown by the same count afterwards.
                                If rowDiff > 0 Then
                                    'list of competitors is growing, grow all years, unit prices and unit cost
                                    affectedRangeItems.Add(GetRangeItem("db_sales_units_unitprice"))
                                    affectedRangeItems.Add(GetRangeItem("db_sales_units_unitcosts"))
                                Else
                                    'note: only need to work on db_sales_units_units as ReconcileRow method took care of growing/shrinking unit price and unit cost ranges
                                    Dim index As Integer = -1
                                    ' When the list is not growing, the first row flagged Remove
                                    ' is applied directly to the sheet. The method then returns
                                    ' without saving the item or raising any event, so later
                                    ' Remove flags wait for another call.
                                    For Each r As Row In CType(e.Item, RangeItem).Rows
                                        index += 1
                                        If r.InsertRemoveCommand = InsertRemoveEnum.Remove Then
                                            ApplyInsertRemoveCommand(CType(e.Item, RangeItem), index)
                                            Exit Sub
                                        End If
                                    Next
                                End If
                            End If
                        Catch
                        End Try

                        'save container First
                        SaveRangeItem(CType(e.Item, RangeItem))
                        ' Reloads rows, number formats and currency from the sheet into the same
                        ' item object, so listeners receive the state as it was written.
                        RefreshRangeItem(CType(e.Item, RangeItem))

                        'save related container second
                        For Each rngItem In affectedRangeItems
                            ' Adds rowDiff rows after the current last row, then drops formulas
                            ' and formatting so plain values are written. With rowDiff 2, a 4-row
                            ' item becomes 6 rows.
                            For i As Integer = 1 To rowDiff
                                rngItem.Rows.InsertAfter(rngItem.Rows.Count - 1)
                            Next
                            rngItem.ClearCellsWithFormulas()
                            rngItem.ClearAllFormats()
                            SaveRangeItem(rngItem)
                        Next

                        'note: special case for options under development dashboard
                        If e.Action = UpdateDataItemAction.Save Then
                            ' Save notifies SaveTableItem listeners; Revert only marks the ID
                            ' dirty.
                            RaiseEvent SaveTableItem(Me, New SaveTableItemEventArgs(CType(e.Item, RangeItem)))
                        Else
                            RaiseEvent MakeDirty(Me, CType(e.Item, RangeItem).ID)
                        End If

                    Case UpdateDataItemAction.AddToCache
                        Dim r As RangeItem = CType(e.Item, RangeItem)
                        ' Replaces any earlier item with the same ID. Keys are compared
                        ' case-sensitively by the default string comparer.
                        If _cachedRangeItems.ContainsKey(r.ID) Then
                            _cachedRangeItems.Remove(r.ID)
                        End If
                        _cachedRangeItems.Add(r.ID, r)

                    Case UpdateDataItemAction.RemoveFromCache
                        Dim r As RangeItem = CType(e.Item, RangeItem)
                        If _cachedRangeItems.ContainsKey(r.ID) Then
                            _cachedRangeItems.Remove(r.ID)
                        End If

                End Select

            ElseIf TypeOf e.Item Is IDefinition Then

                Dim d As IDefinition = CType(e.Item, IDefinition)
                Select Case e.Action
                    Case UpdateDataItemAction.Save, UpdateDataItemAction.Revert
                        ' Both Save and Revert make the definition write itself through this
                        ' workbook.
                        d.SaveDefinition(Me)
                End Select

            ElseIf TypeOf e.Item Is Renvetro.Data.SettingItem Then

                Dim setting As SettingItem = e.Item
                ' Only settings whose ID starts with "PS_", in any case, and that exist as defined
                ' names are pushed into the sheet. Others are ignored.
                If String.Compare("PS_", Left(setting.ID, 3), True) = 0 Then
                    If _internalWorkbook.Names.Item(setting.ID) IsNot Nothing Then
                        Dim range As SpreadsheetGear.IRange = GetRange(setting.ID)
                        If range IsNot Nothing Then
                            range.Value = CType(setting, Renvetro.Data.NameValueItem).Value
                        End If
                    End If
                End If

            End If

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Reloads the item's currency symbol, number formats and rows from the sheet without
    ''' formatting, keeping the same object so existing references see the new content. It then
    ''' reapplies the item's row selection and calls its Refresh. Errors leave the item partly
    ''' refreshed.
    ''' </summary>
    Public Sub RefreshRangeItem(ByRef rangeItem As RangeItem)

        Try
            Dim newDef As RangeItem = GetRangeItem(rangeItem.ID)
            rangeItem.DefaultCurrencySymbol = newDef.DefaultCurrencySymbol

            rangeItem.Styles = New StyleCollection
            If newDef.Styles IsNot Nothing Then
                For Each itm As StyleItem In newDef.Styles
                    rangeItem.Rows.Add(itm)
                Next
            End If

            rangeItem.NumberFormats = New NumberFormatCollection
            If newDef.NumberFormats IsNot Nothing Then
                For Each itm As Renvetro.Data.Styles.NumberFormatItem In newDef.NumberFormats
                    rangeItem.NumberFormats.Add(itm)
                Next
            End If

            rangeItem.Rows.Clear()

            For Each row As Row In newDef.Rows
                rangeItem.Rows.Add(row)
            Next

            rangeItem.SetSelectedRows(rangeItem.GetSelectedRows())
            rangeItem.Refresh()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Reading the flag does not take the lock; only setting it does.
    ''' </summary>
    Public Property BackgroundCalculation As Boolean Implements IWorkbook.BackgroundCalculation
        Get
            Return _internalWorkbook.WorkbookSet.BackgroundCalculation
        End Get
        Set(value As Boolean)
            Try
                _internalWorkbook.WorkbookSet.GetLock()
                _internalWorkbook.WorkbookSet.BackgroundCalculation = value
            Catch
            Finally
                _internalWorkbook.WorkbookSet.ReleaseLock()
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Resolves the ID and passes the range on; nothing happens when the ID does not resolve.
    ''' </summary>
    Public Sub InsertRows(rangeItem As RangeItem, numberOfInsertRows As Integer) Implements IWorkbook.InsertRows
        Dim range As SpreadsheetGear.IRange = GetRange(rangeItem.ID)
        InsertRows(range, numberOfInsertRows)
    End Sub

    Public Sub InsertRows(rangeReference As String, numberOfInsertRows As Integer) Implements IWorkbook.InsertRows
        Dim range As SpreadsheetGear.IRange = GetRange(rangeReference)
        InsertRows(range, numberOfInsertRows)
    End Sub

    ''' <summary>
    ''' Grows the sheet around the first two rows of the range by copying a blank DataTable in with
    ''' InsertCells. Protection is lifted and restored even on failure.
    ''' </summary>
    Public Sub InsertRows(range As SpreadsheetGear.IRange, numberOfInsertRows As Integer)
        If range IsNot Nothing Then
            Dim wasProtected As Boolean = False
            Try
                wasProtected = range.Worksheet.ProtectContents
                range.Worksheet.ProtectContents = False
                ' Narrows the range to its first two rows, widened to whole sheet rows.
                range = range.Cells(0, 0, 1, 0)
                range = range.EntireRow

                Dim dt As New System.Data.DataTable
                dt.Columns.Add()
                ' The table holds numberOfInsertRows + 2 blank rows against a two-row target. A
                ' request for 3 rows means a 5-row table, 3 more rows than the target spans.
                For i As Integer = 1 To numberOfInsertRows + 2
                    dt.Rows.Add()
                Next

                _internalWorkbook.WorkbookSet.GetLock()
                Try
                    ' NoColumnHeaders keeps the DataTable's column name out of the sheet, so only
                    ' blank rows are copied.
                    range.CopyFromDataTable(dt, SpreadsheetGear.Data.SetDataFlags.NoColumnHeaders Or SpreadsheetGear.Data.SetDataFlags.InsertCells)
                Catch ex As Exception
                Finally
                    _internalWorkbook.WorkbookSet.ReleaseLock()
                End Try
            Catch ex As Exception
            Finally
                range.Worksheet.ProtectContents = wasProtected
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes the single entire sheet row at zero-based offset numberOfInsertRows from the top of
    ''' the range; errors are swallowed.
    ''' </summary>
    Public Sub RemoveRows(rangeItem As RangeItem, numberOfInsertRows As Integer) Implements IWorkbook.RemoveRows
        Dim range As SpreadsheetGear.IRange = Nothing
        Try
            range = GetRange(rangeItem.ID)
            If range IsNot Nothing Then
                Try
                    _internalWorkbook.WorkbookSet.GetLock()
                    range = range.Rows(numberOfInsertRows, 0).EntireRow
                    Dim wasProtected As Boolean = False
                    wasProtected = range.Worksheet.ProtectContents
                    range.Delete()
                    range.Worksheet.ProtectContents = wasProtected
                Catch ex As Exception
                Finally
                    _internalWorkbook.WorkbookSet.ReleaseLock()
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every sheet row the resolved range spans; errors are swallowed.
    ''' </summary>
    Public Sub RemoveRows(rangeReference As String) Implements IWorkbook.RemoveRows
        Dim range As SpreadsheetGear.IRange = Nothing
        Try
            range = GetRange(rangeReference)
            If range IsNot Nothing Then
                Try
                    _internalWorkbook.WorkbookSet.GetLock()
                    range = range.EntireRow
                    range.Delete()
                Catch ex As Exception
                Finally
                    _internalWorkbook.WorkbookSet.ReleaseLock()
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns a "'Sheet'!address" string for a sub-range given by zero-based offsets from the
    ''' range's top-left. For a range at B2 with offsets 1, 0, 3, 2, it covers B3:D5. Returns
    ''' Nothing when the key is unresolved or on error.
    ''' </summary>
    Public Function GetRangeReference(key As String, row1Offset As Integer, column1Offset As Integer, row2Offset As Integer, column2Offset As Integer) As String Implements IWorkbook.GetRangeReference
        Dim range As SpreadsheetGear.IRange = Nothing
        Try
            range = GetRange(key)
            If range IsNot Nothing Then
                range = range.Cells(row1Offset, column1Offset, row2Offset, column2Offset)
                Return "'" & range.Worksheet.Name & "'!" & range.Address
            End If
            Return Nothing
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the same kind of reference string for the whole resolved range. Worksheet keys give
    ''' the A1-based extent from GetRange.
    ''' </summary>
    Public Function GetRangeReference(key As String) As String Implements IWorkbook.GetRangeReference
        Dim range As SpreadsheetGear.IRange = Nothing
        Try
            range = GetRange(key)
            If range IsNot Nothing Then
                Return "'" & range.Worksheet.Name & "'!" & range.Address
            End If
            Return Nothing
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Evaluates an expression, with or without a leading "=", on the "Logistics" sheet when one
    ''' exists and otherwise on the first sheet, so unqualified references resolve against that
    ''' sheet. Errors return Nothing.
    ''' </summary>
    Public Function Evaluate(evaluateString As String) As Object Implements IWorkbook.Evaluate
        If Left(evaluateString, 1) = "=" Then
            evaluateString = Right(evaluateString, Len(evaluateString) - 1)
        End If
        Try
            _internalWorkbook.WorkbookSet.GetLock()
            If _internalWorkbook.Worksheets("Logistics") IsNot Nothing Then
                Return _internalWorkbook.Worksheets("Logistics").EvaluateValue(evaluateString)
            Else
                Return _internalWorkbook.Worksheets(0).EvaluateValue(evaluateString)
            End If
        Catch
            Return Nothing
        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try
    End Function

    ''' <summary>
    ''' Built on first read from the wrapped workbook, and stays Nothing while no workbook is
    ''' wrapped.
    ''' </summary>
    Public Property Worksheets As IWorksheetCollection Implements IWorkbook.Worksheets
        Get
            If _worksheets Is Nothing AndAlso _internalWorkbook IsNot Nothing Then
                _worksheets = New WorksheetCollection(_internalWorkbook)
            End If
            Return _worksheets
        End Get
        Set(value As IWorksheetCollection)
            _worksheets = value
        End Set
    End Property

    ''' <summary>
    ''' Clears the given range, both contents and formats, and returns an A1-anchored block of the
    ''' item's row count by its first row's cell count. For example, 5 rows of 3 cells give A1:C5.
    ''' An item without rows, or a Nothing range, returns Nothing.
    ''' </summary>
    Private Function GetWorksheetRangeItem(rangeItem As RangeItem, range As SpreadsheetGear.IRange) As SpreadsheetGear.IRange
        Try
            _internalWorkbook.WorkbookSet.GetLock()

            'Clear the worksheet!!
            range.Clear()

            Return range.Worksheet.Cells(0, 0, rangeItem.Rows.Count - 1, rangeItem.Rows(0).Cells.Count - 1)
        Catch ex As Exception
            Return Nothing
        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try

    End Function

    ''' <summary>
    ''' Serialized under the lock as an Open XML workbook for an .xlsx name, else as Excel 97. The
    ''' file is written after the lock is released.
    ''' </summary>
    Public Sub SaveTo(fileName As String) Implements IWorkbook.SaveTo
        If InternalWorkbook IsNot Nothing Then
            Dim ms As New MemoryStream
            Try
                InternalWorkbook.WorkbookSet.GetLock()
                InternalWorkbook.SaveToStream(ms, If(fileName.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase), SpreadsheetGear.FileFormat.OpenXMLWorkbook, SpreadsheetGear.FileFormat.Excel8))
            Catch
            Finally
                InternalWorkbook.WorkbookSet.ReleaseLock()
            End Try
            ' If serialization threw above, the error was swallowed, and whatever the stream
            ' holds, possibly nothing, is still written to the file.
            SaveStreamToFile(ms, fileName)
        Else
            Throw New Exception("Workbook.InternalWorkbook is nothing")
        End If
    End Sub

    Public Function Find(value As String) As Object Implements IWorkbook.Find
        Return Nothing
    End Function

    Public Function Find(value As String, partialMatch As Boolean, matchCase As Boolean) As Object Implements IWorkbook.Find
        Return Nothing
    End Function

    ''' <summary>
    ''' Performs whole-cell, case-insensitive replacement across every sheet.
    ''' </summary>
    Public Sub Replace(oldValue As String, newValue As String) Implements IWorkbook.Replace

        Replace(oldValue, newValue, False, False)

    End Sub

    Public Sub Replace(oldValue As String, newValue As String, partialMatch As Boolean, matchCase As Boolean) Implements IWorkbook.Replace

        ' Each sheet's used range is searched row by row; this runs without taking the workbook
        ' set's lock.
        For Each sheet As SpreadsheetGear.IWorksheet In _internalWorkbook.Worksheets
            If partialMatch Then
                'use partialMatch to determine whether to use LookAt.Part or LookAt.Whole
                sheet.UsedRange.Replace(oldValue, newValue, SpreadsheetGear.LookAt.Part, SpreadsheetGear.SearchOrder.ByRows, matchCase)
            Else
                sheet.UsedRange.Replace(oldValue, newValue, SpreadsheetGear.LookAt.Whole, SpreadsheetGear.SearchOrder.ByRows, matchCase)
            End If
        Next

    End Sub

    ''' <summary>
    ''' True only when a defined name with that text exists; lookup errors count as False.
    ''' </summary>
    Public Function ContainsNamedRange(name As String) As Boolean Implements IWorkbook.ContainsNamedRange
        Dim ret As Boolean = False
        Try
            _internalWorkbook.WorkbookSet.GetLock()
            Dim item As SpreadsheetGear.IName = Nothing
            item = _internalWorkbook.Names.Item(name)
            If item IsNot Nothing Then
                ret = True
            End If
        Catch ex As Exception
        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' The order matters. The command formats the workbook, table data is saved, and cached items
    ''' drop their number formats, save and reload from the sheet. Finally, OnUpdate's "Apply"
    ''' prefix makes each cached item Refresh once more.
    ''' </summary>
    Public Sub ApplyCurrencyFormat(currencySymbol As String) Implements IWorkbook.ApplyCurrencyFormat
        Dim cmd As New ApplyCurrencyFormatCommand("applyCurrencyFormat", currencySymbol, Me)
        cmd.Execute()
        RaiseEvent SaveAllTableData(Me, New SaveAllTableDataEventArgs(False))
        RefreshCachedRangeItems()
        OnUpdate(Me, New Renvetro.Data.NotifyObserverEventArgs("ApplyCurrencyFormat", Nothing))
    End Sub

    ''' <summary>
    ''' Runs over every cached item. For each, ClearNumberFormats and SaveOptimized come before
    ''' RefreshRangeItem, so the reload reads the sheet after that save.
    ''' </summary>
    Private Sub RefreshCachedRangeItems()

        If _cachedRangeItems IsNot Nothing Then
            For Each item As RangeItem In _cachedRangeItems.Values
                item.ClearNumberFormats()
                item.SaveOptimized()
                RefreshRangeItem(item)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Applies the data entry format and asks listeners to save all table data. Unlike
    ''' ApplyCurrencyFormat, cached items are not refreshed.
    ''' </summary>
    Public Sub ApplyDataEntryCellFormat(font As System.Drawing.Font, backColor As System.Drawing.Color, foreColor As System.Drawing.Color) Implements IWorkbook.ApplyDataEntryCellFormat
        Dim cmd As New ApplyDataEntryCellFormatCommand("applyDataEntryCellFormat", font, backColor, foreColor, Me)
        cmd.Execute()
        RaiseEvent SaveAllTableData(Me, New SaveAllTableDataEventArgs(False))
    End Sub

    ''' <summary>
    ''' Runs the font command only; no save or update events are raised here.
    ''' </summary>
    Public Sub ApplyFontName(fontName As String) Implements IWorkbook.ApplyFontName
        Dim cmd As New ApplyFontNameCommand("applyFontName", fontName, Me)
        cmd.Execute()
    End Sub

    ''' <summary>
    ''' These view flags only store a value and raise PropertyChanged; nothing in this class applies
    ''' them to the sheets.
    ''' </summary>
    Public Property ShowGridlines As Boolean Implements IWorkbook.ShowGridLines
        Get
            Return _showGridLines
        End Get
        Set(value As Boolean)
            _showGridLines = value
            OnPropertyChanged("ShowGridlines")
        End Set
    End Property

    Public Property ShowHeadings As Boolean Implements IWorkbook.ShowHeadings
        Get
            Return _showHeadings
        End Get
        Set(value As Boolean)
            _showHeadings = value
            OnPropertyChanged("ShowHeadings")
        End Set
    End Property

    Public Property UseFreezePanes As Boolean Implements IWorkbook.UseFreezePanes
        Get
            Return _useFreezePanes
        End Get
        Set(value As Boolean)
            _useFreezePanes = value
            OnPropertyChanged("UseFreezePanes")
        End Set
    End Property

    ''' <summary>
    ''' Defaults: headings and freeze panes on, gridlines off.
    ''' </summary>
    Private _showHeadings As Boolean = True
    Private _useFreezePanes As Boolean = True
    Private _showGridLines As Boolean = False

    Protected Sub OnPropertyChanged(info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

    ''' <summary>
    ''' Relays a change raised elsewhere with its original sender.
    ''' </summary>
    Protected Sub OnPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Defaults to the current thread culture's name on first read, then keeps that value until it
    ''' is set.
    ''' </summary>
    Public Property CultureName As String Implements IWorkbook.CultureName
        Get
            If _cultureName Is Nothing Then
                _cultureName = System.Globalization.CultureInfo.CurrentCulture.Name
            End If
            Return _cultureName
        End Get
        Set(value As String)
            _cultureName = value
            OnPropertyChanged("CultureName")
        End Set
    End Property

    ''' <summary>
    ''' Relays progress. Exceptions thrown by handlers are swallowed, so reporting never fails the
    ''' caller.
    ''' </summary>
    Public Sub OnProgressChanged(sender As Object, e As ProgressChangedEventArgs) Implements IWorkbook.OnProgressChanged
        Try
            RaiseEvent ProgressChanged(sender, e)
        Catch
        End Try
    End Sub

    Private _cultureName As String

    ''' <summary>
    ''' Read lazily from the PS_currencysymbol name and cached. While that name is missing, the
    ''' value stays Nothing and the lookup repeats on every read. Setting it changes only the cached
    ''' value, not the workbook.
    ''' </summary>
    Public Property CurrencySymbol As String Implements IWorkbook.CurrencySymbol
        Get

            If _currencySymbol Is Nothing Then
                Try
                    Dim range As SpreadsheetGear.IRange

                    _internalWorkbook.WorkbookSet.GetLock()
                    range = GetRange("PS_currencysymbol")
                    If range IsNot Nothing Then
                        _currencySymbol = range.Value
                    End If
                Catch
                Finally
                    _internalWorkbook.WorkbookSet.ReleaseLock()
                End Try
            End If

            Return _currencySymbol

        End Get
        Set(value As String)
            _currencySymbol = value

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("CurrencySymbol"))

        End Set
    End Property


    ''' <summary>
    ''' This method and ClearRanges delegate to command objects built with this workbook and run
    ''' them at once.
    ''' </summary>
    Public Sub ClearBackgroundColors(colors() As String) Implements IWorkbook.ClearBackgroundColors
        Dim cmd As New ClearbackgroundColorsCommand("clearBackgroundColors", colors, Me)
        cmd.Execute()
    End Sub

    Public Sub ClearRanges(rangeNames() As String) Implements IWorkbook.ClearRanges
        Dim cmd As New ClearRangesCommand("clearRanges", rangeNames, Me)
        cmd.Execute()
    End Sub

    ''' <summary>
    ''' RemoveRows on a single name swallows its own errors, so one failing name does not stop the
    ''' rest.
    ''' </summary>
    Public Sub RemoveRows(rangeNames() As String) Implements IWorkbook.RemoveRows
        Try
            For Each n As String In rangeNames
                RemoveRows(n)
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' An exception from Remove ends the loop, leaving the later sheets in place.
    ''' </summary>
    Public Sub RemoveWorksheets(sheetNames() As String) Implements IWorkbook.RemoveWorksheets
        Try
            For Each sn As String In sheetNames
                Worksheets.Remove(sn)
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Read by SaveRangeItemSub: when True, locked cells are written as well.
    ''' </summary>
    Public Property OverwriteLockedCells As Boolean Implements IWorkbook.OverwriteLockedCells
        Get
            Return _overwriteLockedCells
        End Get
        Set(value As Boolean)
            _overwriteLockedCells = value
        End Set
    End Property

    ''' <summary>
    ''' Asks GetTableDef handlers for the definition of an ID; returns Nothing when no handler
    ''' supplies one.
    ''' </summary>
    Public Function GetTableDefinition(rangeItemID As String) As TableDefinition Implements IWorkbook.GetTableDefinition
        Dim e As New Renvetro.Tables.GetDefinitionEventArgs(rangeItemID)
        RaiseEvent GetTableDef(Me, e)
        If e.Definition IsNot Nothing Then
            Return e.Definition
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the first defined name starting with "db_" whose range intersects the given range or
    ''' key, in the order the names collection yields them, and loads that name as a RangeItem.
    ''' Returns Nothing otherwise.
    ''' </summary>
    Public Function GetDBRangeItem(range As Object) As RangeItem Implements IWorkbook.GetDBRangeItem
        Dim rng As SpreadsheetGear.IRange = Nothing
        If TypeOf range Is SpreadsheetGear.IRange Then
            rng = CType(range, SpreadsheetGear.IRange)
        ElseIf TypeOf range Is String Then
            rng = GetRange(CType(range, String))
        End If
        Dim item As RangeItem = Nothing
        If rng IsNot Nothing Then
            Try
                _internalWorkbook.WorkbookSet.GetLock()
                For Each n As SpreadsheetGear.IName In _internalWorkbook.Names
                    If n.Name.StartsWith("db_", StringComparison.OrdinalIgnoreCase) Then
                        Dim dbRange As SpreadsheetGear.IRange = n.RefersToRange
                        If dbRange.Intersect(rng) IsNot Nothing Then
                            item = GetRangeItem(n.Name)
                            ' Exit Try leaves the loop at the first hit and still runs Finally.
                            Exit Try
                        End If
                    End If
                Next
            Catch ex As Exception
            Finally
                _internalWorkbook.WorkbookSet.ReleaseLock()
            End Try
        End If

        Return item
    End Function

    Private _currencySymbol As String = Nothing, _overwriteLockedCells As Boolean

    Public Sub OnSettingUpdate(sender As Object, e As FactChangedEventArgs) Implements IWorkbook.OnSettingUpdate
        RaiseEvent SettingUpdate(sender, e)
    End Sub

    ''' <summary>
    ''' Only ClassicTableDefinition entries are applied, and names without the "rowhide" prefix are
    ''' ignored. Unhiding runs after hiding, so a name in both lists ends up visible.
    ''' </summary>
    Public Sub ApplyHiddenRows(rangeItemID As String) Implements IWorkbook.ApplyHiddenRows
        Dim d As TableDefinition = GetTableDefinition(rangeItemID)
        If d IsNot Nothing Then
            If TypeOf d Is ClassicTableDefinition Then
                Try
                    _internalWorkbook.WorkbookSet.GetLock()
                    Dim d2 As ClassicTableDefinition = CType(d, ClassicTableDefinition)
                    If d2.HideRanges IsNot Nothing Then
                        For Each rngName As String In d2.HideRanges
                            If rngName.StartsWith("rowhide", StringComparison.OrdinalIgnoreCase) Then
                                Dim rng As SpreadsheetGear.IRange = GetRange(rngName)
                                If rng IsNot Nothing Then
                                    rng.EntireRow.Hidden = True
                                End If
                            End If
                        Next
                    End If
                    If d2.UnHideRanges IsNot Nothing Then
                        For Each rngName As String In d2.UnHideRanges
                            If rngName.StartsWith("rowhide", StringComparison.OrdinalIgnoreCase) Then
                                Dim rng As SpreadsheetGear.IRange = GetRange(rngName)
                                If rng IsNot Nothing Then
                                    rng.EntireRow.Hidden = False
                                End If
                            End If
                        Next
                    End If
                Catch
                Finally
                    _internalWorkbook.WorkbookSet.ReleaseLock()
                End Try

            End If
        End If

    End Sub

    ''' <summary>
    ''' Caches the last definition looked up by FormulaReset along with its ID, so repeated resets
    ''' on the same item raise GetTableDef only once.
    ''' </summary>
    Private lastFormulaResetTableDef As TableDefinition = Nothing, lastFormulaResetTableDefID As String = Nothing

    Public Sub FormulaReset(rangeItem As RangeItem, rowOffset As Integer, columnOffset As Integer) Implements IWorkbook.FormulaReset
        Try
            Dim range As SpreadsheetGear.IRange = GetRange(rangeItem.ID)
            If range IsNot Nothing Then
                range = range.Cells(rowOffset, columnOffset)
                ' The definition is looked up again when the ID changes or the cached definition
                ' is Nothing.
                If lastFormulaResetTableDefID Is Nothing OrElse lastFormulaResetTableDefID <> rangeItem.ID OrElse lastFormulaResetTableDef Is Nothing Then
                    lastFormulaResetTableDef = GetTableDefinition(rangeItem.ID)
                    lastFormulaResetTableDefID = rangeItem.ID
                End If
                If lastFormulaResetTableDef IsNot Nothing Then
                    ' A definition of another type makes this cast throw, and the method swallows
                    ' the error.
                    Dim formulaResets As FormulaResets = CType(lastFormulaResetTableDef, ClassicTableDefinition).FormulaResets
                    If formulaResets IsNot Nothing AndAlso formulaResets.Count > 0 Then
                        SSGear.Windows.Forms.FormulaResetCommand.FormulaResetCell(range, formulaResets)
                    End If
                    ' rangeItem is passed ByVal, so the reloaded item replaces only the local
                    ' reference. The caller's object is not updated, and Save is called on the new
                    ' one.
                    rangeItem = GetRangeItem(rangeItem.ID, False)
                    rangeItem.Save()
                End If
            End If

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Returns a fixed list of eight symbols, in this order.
    ''' </summary>
    Public Function GetCurrencySymbols() As System.Collections.ObjectModel.Collection(Of String) Implements IWorkbook.GetCurrencySymbols
        Dim ret As New Collection(Of String)
        ret.Add("$")
        ret.Add("€")
        ret.Add("£")
        ret.Add("¥")
        ret.Add("$A")
        ret.Add("HK$")
        ret.Add("NZ$")
        ret.Add("R")
        Return ret
    End Function

    ''' <summary>
    ''' Returns the name of the sheet that holds the resolved range, or Nothing when the reference
    ''' does not resolve.
    ''' </summary>
    Public Function GetWorksheetNameFromRangeReference(rangeReference As String) As String Implements IWorkbook.GetWorksheetNameFromRangeReference
        Dim name As String = Nothing

        Dim range As SpreadsheetGear.IRange = GetRange(rangeReference)
        If range IsNot Nothing Then
            Try
                _internalWorkbook.WorkbookSet.GetLock()
                name = range.Worksheet.Name
            Catch

            Finally
                _internalWorkbook.WorkbookSet.ReleaseLock()
            End Try

        End If

        Return name

    End Function

    Public Sub OnUpdate(sender As Object, e As Renvetro.Data.NotifyObserverEventArgs) Implements IWorkbook.OnUpdate

        ' Listeners are notified first. Then, for messages starting with "Apply", every cached
        ' item is refreshed so its in-memory formatting follows the workbook.
        RaiseEvent Update(sender, e)

        'for preserving formatting on workbooks in memory after saving
        If e.Message.StartsWith("Apply", StringComparison.OrdinalIgnoreCase) AndAlso _cachedRangeItems IsNot Nothing Then
            For Each rangeItem As RangeItem In _cachedRangeItems.Values
                rangeItem.Refresh()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Filled only through AddToCache actions in NotifyUpdateDataItem, and read by
    ''' RefreshCachedRangeItems and OnUpdate.
    ''' </summary>
    Private _cachedRangeItems As New Dictionary(Of String, RangeItem)

    ''' <summary>
    ''' Applies one row's InsertRemoveCommand to the sheet, by row index within the item, and
    ''' returns the item reloaded from the sheet. The index must fall inside the range's rows;
    ''' otherwise the sheet is left alone.
    ''' </summary>
    Private Function ApplyInsertRemoveCommand(rangeItem As RangeItem, rowindex As Integer) As RangeItem

        Try
            _internalWorkbook.WorkbookSet.GetLock()
            Dim range As SpreadsheetGear.IRange = GetRange(rangeItem.ID)
            If range IsNot Nothing Then
                If rowindex < range.RowCount Then

                    Dim wasProtected As Boolean = False
                    wasProtected = range.Worksheet.ProtectContents

                    Dim e As New Renvetro.Tables.GetDefinitionEventArgs(rangeItem.ID)
                    RaiseEvent GetTableDef(Me, e)
                    Dim d As TableDefinition = e.Definition

                    ' Narrows the range to the target row, then widens it to the whole sheet row
                    ' for the commands.
                    range = range.Cells(rowindex, 0, rowindex, 1)
                    range = range.EntireRow
                    Select Case rangeItem.Rows(rowindex).InsertRemoveCommand


                        Case InsertRemoveEnum.Insert
                            InsertCommand.InsertRows(range, 1, d, Me)

                        Case InsertRemoveEnum.InsertAfter
                            'step down if needed
                            If rowindex < rangeItem.Rows.Count - 1 Then
                                ' InsertAfter inserts at the next row down. For the item's last
                                ' row, InsertAsLastRowInRange is used instead.
                                range = range.Cells(1, 0, 1, 1)
                                range = range.EntireRow
                                InsertCommand.InsertRows(range, 1, d, Me)
                            Else
                                InsertCommand.InsertAsLastRowInRange(range, 1, d, Me)
                            End If

                        Case InsertRemoveEnum.Remove
                            DeleteCommand.DeleteRows(range, 1, d, Me)

                    End Select
                    'reset the protect contents property
                    range.Worksheet.ProtectContents = wasProtected
                End If
            End If
        Catch
        Finally
            _internalWorkbook.WorkbookSet.ReleaseLock()
        End Try
        ' The item is reloaded outside the lock, even when nothing was changed.
        Return GetRangeItem(rangeItem.ID)

    End Function

End Class
