' Wraps a SpreadsheetGear workbook view so that a table is shown as a block of cells built from
' workbook defined names. Setting DisplayRangeNames computes the bounding box of those names,
' points the view at it and hides columns that no name covers. HideRangeNames, UnHideRangeNames
' and RangeIsVisible then show or hide whole rows and columns, and SetActiveRange moves the
' selection. Every member that touches the workbook takes the view lock and releases it in a
' Finally block. Most members swallow exceptions. DisplayRangeNames should be set before the hide,
' unhide, freeze and selection members, because they read DisplayRange.
Imports SpreadsheetGear.Windows
Imports SpreadsheetGear.Windows.Forms
Imports System.Collections.ObjectModel

Namespace Windows.Forms
    ''' <summary>
    ''' This class is a wrapper for displaying a spreadsheet table within a SpreadsheetGear spreadsheet
    ''' </summary>
    Public Class DisplaySpreadsheetTable
        Implements IDisplaySpreadsheetTable
        ''' <summary>
        ''' Workbook taken from the model's internal implementation object; all name and worksheet
        ''' lookups go through it.
        ''' </summary>
        Private _workbook As SpreadsheetGear.IWorkbook
        ''' <summary>
        ''' View that shows the table; its lock guards every workbook access, and its
        ''' DisplayReference, RangeSelection and Tag are written here.
        ''' </summary>
        Private _workbookView As SpreadsheetGear.Windows.Forms.WorkbookView
        ''' <summary>
        ''' Bounding box of the resolved display names, rebuilt by BuildDisplayRange; Nothing until
        ''' DisplayRangeNames has been set.
        ''' </summary>
        Private _displayRange As SpreadsheetGear.IRange = Nothing
        ''' <summary>
        ''' Backing stores for DisplayRangeNames, DisplayWorksheet, HideRangeNames and
        ''' UnHideRangeNames, kept exactly as the caller passed them so the getters return the same
        ''' values.
        ''' </summary>
        Private _displayRangeNames As Collection(Of String)
        Private _displayWorksheet As String
        Private _hideRangeNames As Collection(Of String)
        Private _unhideRangeNames As Collection(Of String)

        ''' <summary>
        ''' Constructor, sets the spreadsheet view object the class will be using to display the table.
        ''' </summary>
        Public Sub New(ByVal spreadsheetModel As ISpreadsheetModel, ByVal workbookView As SpreadsheetGear.Windows.Forms.WorkbookView)
            ' The view lock is held while reading the model's workbook, so the cast does not race
            ' with the view. Any failure is swallowed and the lock is still released.
            Try
                workbookView.GetLock()
                _workbook = CType(spreadsheetModel.CurrentWorkbook.InternalImplementationObject, SpreadsheetGear.IWorkbook)
                _workbookView = workbookView
            Catch
            Finally
                workbookView.ReleaseLock()
            End Try

        End Sub

        ''' <summary>
        ''' Gets or sets the range used for display
        ''' </summary>
        Public Property DisplayRange() As SpreadsheetGear.IRange
            Get
                Return _displayRange
            End Get
            Set(ByVal value As SpreadsheetGear.IRange)
                ' BuildDisplayRange writes through this setter while it grows the bounding box, so
                ' the value changes several times during one rebuild.
                _displayRange = value
            End Set
        End Property

        ''' <summary>
        ''' Sets the display range of a spreadsheet based on a set of named ranges using the union of all named ranges.
        ''' </summary>
        ''' <returns>Address of display range</returns>
        Private Function BuildDisplayRange(ByVal rangeNames As Collection(Of String)) As String
            ' Returns the external A1 address of the bounding box and, as a side effect, sets
            ' column visibility through ShowColumns.
            Dim displayRangeAddress As String
            Dim rangeName As String
            Dim namedRange As SpreadsheetGear.IRange = Nothing
            Dim namedRanges As New Collection(Of SpreadsheetGear.IRange)
            ' Offsets for Cells, relative to the current box's top-left cell; zero or negative
            ' values move that corner up or left, and bottom/right are inclusive end offsets.
            Dim leftExtension As Long
            Dim rightExtension As Long
            Dim topExtension As Long
            Dim bottomExtension As Long
            DisplayRange = Nothing

            ' The result is the bounding box of all named ranges, so cells lying between separate
            ' ranges fall inside it. Names that do not resolve are skipped. An empty
            ' collection leaves DisplayRange Nothing and GetAddress throws.
            For Each rangeName In rangeNames
                ' Each name is resolved under the view lock; an unknown name gives Nothing.
                namedRange = GetNamedRange(rangeName)
                If DisplayRange Is Nothing Then
                    DisplayRange = namedRange
                    namedRanges.Add(namedRange)
                    Continue For
                Else
                    If namedRange Is Nothing Then Continue For
                    namedRanges.Add(namedRange)
                    leftExtension = 0
                    rightExtension = 0
                    topExtension = 0
                    bottomExtension = 0
                    If namedRange.Row < DisplayRange.Row Then
                        ' Negative offset moves the top edge up, e.g. box starts at row 5 and the
                        ' name at row 3, giving -2.
                        topExtension = namedRange.Row - DisplayRange.Row
                    End If
                    If namedRange.Row + namedRange.RowCount - 1 > DisplayRange.Row + DisplayRange.RowCount - 1 Then
                        ' The new bottom edge is measured from the box's current top row, e.g.
                        ' name rows 8..9 against box row 5 gives 8 + 2 - 5 - 1 = 4.
                        bottomExtension = namedRange.Row + namedRange.RowCount - DisplayRange.Row - 1
                    Else
                        ' Otherwise the existing bottom edge is kept, i.e. offset RowCount - 1
                        ' from the top.
                        bottomExtension = DisplayRange.RowCount - 1
                    End If
                    If namedRange.Column < DisplayRange.Column Then
                        leftExtension = namedRange.Column - DisplayRange.Column
                    End If
                    ' Same rule for columns. Example: box C..D (Column 2, ColumnCount 2) and name
                    ' E (Column 4, ColumnCount 1): 4 > 3, so right = 4 + 1 - 2 - 1 = 2 and left =
                    ' 0, widening the box to C..E.
                    If namedRange.Column + namedRange.ColumnCount - 1 > DisplayRange.Column + DisplayRange.ColumnCount - 1 Then
                        rightExtension = namedRange.Column + namedRange.ColumnCount - DisplayRange.Column - 1
                    Else
                        rightExtension = DisplayRange.ColumnCount - 1
                    End If
                    ' Re-anchors the box to the union of the old box and this name. Rows 5..7 plus
                    ' rows 3..4 gives Cells(-2, 0, 2, ...), i.e. rows 3..7.
                    DisplayRange = DisplayRange.Cells(topExtension, leftExtension, bottomExtension, rightExtension)
                End If
            Next

            ' The external form of the address (last argument True) is what DisplayRangeNames
            ' hands to the view's DisplayReference.
            displayRangeAddress = DisplayRange.GetAddress(False, False, SpreadsheetGear.ReferenceStyle.A1, True)
            ' Columns inside the box that no named range covers get a False flag and are hidden,
            ' so gaps between separate ranges disappear from view.
            ShowColumns = GetColumnIsVisibleCollection(namedRanges, DisplayRange)
            Return displayRangeAddress
        End Function

        ''' <summary>
        ''' Builds one flag per column of displayRange, True where any named range covers the
        ''' column. Example: box C..E and names C and E give True, False, True.
        ''' </summary>
        Private Function GetColumnIsVisibleCollection(ByVal namedRanges As Collection(Of SpreadsheetGear.IRange), ByVal displayRange As SpreadsheetGear.IRange) As Collection(Of Boolean)
            Dim returnValue As New Collection(Of Boolean)
            ' All columns start as not covered.
            For i As Integer = 0 To displayRange.ColumnCount - 1
                returnValue.Add(False)
            Next
            For Each namedRange As SpreadsheetGear.IRange In namedRanges
                ' The per-range Try means a Nothing entry or a column outside the box stops only
                ' that range; flags already set stay set.
                Try
                    ' Converts the absolute sheet column into an index within the box, e.g. column
                    ' 4 against a box starting at 2 gives index 2.
                    Dim startingColumn As Long = namedRange.Column - displayRange.Column
                    For j As Integer = 0 To namedRange.ColumnCount - 1
                        returnValue.Item(CInt(j + startingColumn)) = True
                    Next
                Catch ex As Exception

                End Try
            Next
            Return returnValue
        End Function


        ''' <summary>
        ''' Looks up a workbook defined name under the view lock and returns the cells it refers to,
        ''' or Nothing when the lookup yields no name.
        ''' </summary>
        Private Function GetNamedRange(ByVal namedRange As String) As SpreadsheetGear.IRange
            Dim returnValue As SpreadsheetGear.IRange = Nothing
            Dim spreadsheetName As SpreadsheetGear.IName = Nothing
            Try
                _workbookView.GetLock()
                spreadsheetName = _workbook.Names(namedRange)
                If spreadsheetName IsNot Nothing Then returnValue = spreadsheetName.RefersToRange

            Finally
                _workbookView.ReleaseLock()
            End Try
            Return returnValue
        End Function


        ''' <summary>
        ''' Resolves text first as a defined name, then through the display range's Range indexer.
        ''' It returns Nothing when the name is unknown and no display range exists.
        ''' </summary>
        Private Function GetRange(ByVal range As String) As SpreadsheetGear.IRange
            Dim returnValue As SpreadsheetGear.IRange = Nothing
            returnValue = GetNamedRange(range)
            ' Used by RangeIsVisible, so plain addresses there depend on DisplayRange having been
            ' set.
            If returnValue Is Nothing AndAlso _displayRange IsNot Nothing Then returnValue = _displayRange.Range(range)
            Return returnValue
        End Function

        ''' <summary>
        ''' Freezes panes at specified row and column
        ''' </summary>
        Public Property FreezePanes(ByVal rowsFrozen As Integer, ByVal columnsFrozen As Integer) As Boolean Implements IDisplaySpreadsheetTable.FreezePanes
            Get
                ' Reads the active sheet's freeze flag; the row and column arguments play no part
                ' in the getter, and errors yield False.
                Dim returnValue As Boolean
                Try
                    _workbookView.GetLock()
                    returnValue = _workbook.ActiveSheet.WindowInfo.FreezePanes
                Catch
                Finally
                    _workbookView.ReleaseLock()
                End Try
                Return returnValue
            End Get
            Set(ByVal value As Boolean)
                Try
                    _workbookView.GetLock()
                    ' Set split first so the following changes don't result in a flicker
                    Dim windowInfo As SpreadsheetGear.IWorksheetWindowInfo = _workbook.ActiveSheet.WindowInfo
                    ' Scrolling to the display range's top-left before splitting anchors the
                    ' frozen panes at the table's corner rather than wherever the user had
                    ' scrolled.
                    If DisplayRange IsNot Nothing Then
                        windowInfo.ScrollRow = DisplayRange.Row
                        windowInfo.ScrollColumn = DisplayRange.Column
                    Else
                        windowInfo.ScrollRow = 0
                        windowInfo.ScrollColumn = 0
                    End If
                    ' Clearing split and freeze first resets any earlier layout, so setting False
                    ' leaves the sheet unfrozen and scrolled to the table.
                    windowInfo.SplitRows = 0
                    windowInfo.SplitColumns = 0
                    windowInfo.FreezePanes = False
                    windowInfo = Nothing
                    If value Then
                        ' Window info is fetched again for the freeze pass; the scroll is repeated
                        ' so the split counts are taken from the table's corner.
                        Dim otherwindowInfo As SpreadsheetGear.IWorksheetWindowInfo = _workbook.ActiveSheet.WindowInfo
                        If DisplayRange IsNot Nothing Then
                            otherwindowInfo.ScrollRow = DisplayRange.Row
                            otherwindowInfo.ScrollColumn = DisplayRange.Column
                        Else
                            otherwindowInfo.ScrollRow = 0
                            otherwindowInfo.ScrollColumn = 0
                        End If
                        ' Split counts are numbers of rows and columns, e.g. rowsFrozen = 1 keeps
                        ' one header row fixed above the scrolling area.
                        otherwindowInfo.SplitRows = rowsFrozen
                        otherwindowInfo.SplitColumns = columnsFrozen
                        otherwindowInfo.FreezePanes = True
                        otherwindowInfo = Nothing
                    End If
                Catch
                Finally
                    _workbookView.ReleaseLock()
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Freezes panes at current cell location
        ''' </summary>
        Public Property FreezePanes() As Boolean Implements IDisplaySpreadsheetTable.FreezePanes
            Get
                ' Same read as the two-argument getter.
                Dim returnValue As Boolean
                Try
                    _workbookView.GetLock()
                    returnValue = _workbook.ActiveSheet.WindowInfo.FreezePanes
                Catch

                Finally
                    _workbookView.ReleaseLock()
                End Try
                Return returnValue
            End Get
            Set(ByVal value As Boolean)
                ' Without a display range there is no anchor, so the setter does nothing in either
                ' direction.
                If DisplayRange Is Nothing Then Return
                Try
                    _workbookView.GetLock()
                    ' Turning off clears the split and scrolls back to the table's top-left,
                    ' matching the two-argument setter's reset.
                    If Not value Then
                        Dim workSheetWindowInfo As SpreadsheetGear.IWorksheetWindowInfo = _workbook.ActiveSheet.WindowInfo
                        workSheetWindowInfo.ScrollRow = DisplayRange.Row
                        workSheetWindowInfo.ScrollColumn = DisplayRange.Column
                        workSheetWindowInfo.SplitRows = 0
                        workSheetWindowInfo.SplitColumns = 0
                        workSheetWindowInfo.FreezePanes = False
                        workSheetWindowInfo = Nothing
                    Else
                        Dim workSheetWindowInfo As SpreadsheetGear.IWorksheetWindowInfo = _workbook.ActiveSheet.WindowInfo
                        ' Turning on only sets the freeze flag and keeps the current window
                        ' position and split, so the freeze lands where the view currently is.
                        workSheetWindowInfo.FreezePanes = True
                        workSheetWindowInfo = Nothing
                    End If
                Catch

                Finally
                    _workbookView.ReleaseLock()
                End Try
            End Set

        End Property

        ''' <summary>
        ''' Show workbook sheet tabs
        ''' </summary>
        Public Property ShowTabs() As Boolean Implements IDisplaySpreadsheetTable.ShowTabs
            Get
                Dim returnValue As Boolean
                Try
                    _workbookView.GetLock()
                    ' Workbook-level window setting on the view, not tied to the display range.
                    returnValue = _workbookView.ActiveWorkbookWindowInfo.DisplayWorkbookTabs
                Catch

                Finally
                    _workbookView.ReleaseLock()
                End Try
                Return returnValue
            End Get
            Set(ByVal value As Boolean)
                Try
                    _workbookView.GetLock()
                    ' Errors are swallowed, so a failed change leaves the previous tab setting in
                    ' place.
                    _workbookView.ActiveWorkbookWindowInfo.DisplayWorkbookTabs = value
                Catch ex As Exception

                Finally
                    _workbookView.ReleaseLock()
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a collection of Boolean values identifying whether a
        ''' column should be displayed
        ''' </summary>
        Private Property ShowColumns() As Collection(Of Boolean)
            Get
                ' Both branches return Nothing; the flags are only written, by BuildDisplayRange,
                ' and never read back.
                If DisplayRange Is Nothing Then
                    Return Nothing
                End If
                Return Nothing
            End Get
            Set(ByVal value As Collection(Of Boolean))
                'set the visibility of columns based on the list of boolean values 
                Try
                    ' Unprotect the sheet so that column visibility can be set
                    _workbookView.GetLock()
                    ' Protection is read first and written back after the loop, so unprotecting is
                    ' temporary.
                    Dim [protected] As Boolean = DisplayRange.Worksheet.ProtectContents
                    DisplayRange.Worksheet.ProtectContents = False
                    Dim range As SpreadsheetGear.IRange
                    Dim rangeEntireColumn As SpreadsheetGear.IRange
                    ' One flag per display column is read by index, in the order
                    ' GetColumnIsVisibleCollection produced them; a shorter collection throws on
                    ' Item and the catch ends the pass.
                    For columnIndex As Integer = 0 To DisplayRange.ColumnCount - 1
                        range = DisplayRange.Cells(0, columnIndex)
                        rangeEntireColumn = range.EntireColumn
                        ' Hiding acts on the entire sheet column, so cells above and below the
                        ' display range in that column are hidden too.
                        rangeEntireColumn.Hidden = Not value.Item(columnIndex)
                    Next
                    DisplayRange.Worksheet.ProtectContents = [protected]
                Catch ex As Exception

                Finally
                    _workbookView.ReleaseLock()
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the display using the array of columns names
        ''' </summary>
        Public Property DisplayRangeNames() As Collection(Of String) Implements IDisplaySpreadsheetTable.DisplayRangeNames
            Get
                Return _displayRangeNames
            End Get

            Set(ByVal value As Collection(Of String))
                ' Names are stored before the rebuild, so the getter returns them even if building
                ' the range fails.
                _displayRangeNames = value
                Try
                    _workbookView.GetLock()
                    ' Rebuilds DisplayRange and column visibility, then points the view at the new
                    ' box. On any error DisplayReference keeps its previous value.
                    _workbookView.DisplayReference = BuildDisplayRange(value)
                Catch ex As Exception

                Finally
                    _workbookView.ReleaseLock()
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the array of range names representing columns and rows that are hidden
        ''' </summary>
        Public Property HideRangeNames() As Collection(Of String) Implements IDisplaySpreadsheetTable.HideRangeNames
            Get
                ' Returns the stored names; it does not report which rows or columns are actually
                ' hidden.
                Return _hideRangeNames
            End Get
            Set(ByVal value As Collection(Of String))
                _hideRangeNames = value
                Try
                    _workbookView.GetLock()
                    ' DisplayRange must already be set; otherwise this line throws and the catch
                    ' skips all hiding, though the names are already stored.
                    Dim [protected] As Boolean = DisplayRange.Worksheet.ProtectContents
                    DisplayRange.Worksheet.ProtectContents = False

                    ' Change hide behaviour to allow hiding rows in the Milestones CAM screen
                    If DisplayRange.Worksheet.Name.Contains("Milestones") AndAlso DisplayRange.Rows.Count > 2 Then
                        ' Show all rows
                        ' Start at row index 2 (row 3) - don't hide the first two messages row
                        For index As Integer = 2 To DisplayRange.Rows.Count - 1
                            ' Rows from index 2 down are unhidden first, so only rows named in
                            ' this call end up hidden; rows 0 and 1 of the table keep their state.
                            DisplayRange.Cells(index, 0).EntireRow.Hidden = False
                        Next
                    End If

                    Dim rangeName As String
                    Dim range As SpreadsheetGear.IRange
                    ' A Nothing collection is treated as empty, which still runs the unhide pass
                    ' above.
                    For Each rangeName In If(value, New Collection(Of String))
                        range = Nothing
                        ' Names that do not resolve are skipped silently.
                        range = GetNamedRange(rangeName)
                        If range IsNot Nothing Then
                            ' The prefix picks the axis, compared without case, e.g.
                            ' "ColHide_Notes" hides the named range's whole columns and
                            ' "rowhide_Total" its whole rows. Names with neither prefix are
                            ' ignored.
                            If rangeName.StartsWith("colhide", StringComparison.OrdinalIgnoreCase) Then
                                range.EntireColumn.Hidden = True
                            ElseIf rangeName.StartsWith("rowhide", StringComparison.OrdinalIgnoreCase) Then
                                range.EntireRow.Hidden = True
                            End If
                        End If
                    Next
                    ' Restores the protection state read before the changes.
                    DisplayRange.Worksheet.ProtectContents = [protected]
                Catch ex As Exception

                Finally
                    _workbookView.ReleaseLock()
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the array of range names representing hidden columns and rows that should not be hidden.
        ''' </summary>
        Public Property UnHideRangeNames() As Collection(Of String) Implements IDisplaySpreadsheetTable.UnHideRangeNames
            Get
                ' Returns the stored names; like HideRangeNames, it is not read back from the
                ' sheet.
                Return Me._unhideRangeNames
            End Get
            Set(ByVal value As Collection(Of String))
                Me._unhideRangeNames = value
                Try
                    _workbookView.GetLock()
                    ' Like HideRangeNames, this depends on DisplayRange being set; a missing range
                    ' throws and the catch skips every unhide.
                    Dim [protected] As Boolean = DisplayRange.Worksheet.ProtectContents
                    DisplayRange.Worksheet.ProtectContents = False
                    'set the default to the value in the array of range names to true
                    Dim rangeName As String
                    Dim range As SpreadsheetGear.IRange
                    ' Mirrors HideRangeNames with the same prefix rule, but sets Hidden to False.
                    ' It has no row reset pass, so only the named rows and columns change.
                    For Each rangeName In If(value, New Collection(Of String))
                        range = Nothing
                        range = GetNamedRange(rangeName)
                        If range IsNot Nothing Then
                            ' "colhide" and "rowhide" prefixes choose columns or rows. Case is
                            ' ignored, and other names are skipped.
                            If rangeName.StartsWith("colhide", StringComparison.OrdinalIgnoreCase) Then
                                range.EntireColumn.Hidden = False
                            ElseIf rangeName.StartsWith("rowhide", StringComparison.OrdinalIgnoreCase) Then
                                range.EntireRow.Hidden = False
                            End If
                        End If
                    Next
                    ' Restores the sheet protection captured before unprotecting.
                    DisplayRange.Worksheet.ProtectContents = [protected]
                Catch

                Finally
                    _workbookView.ReleaseLock()
                End Try

            End Set
        End Property

        ''' <summary>
        ''' True if Range Is Visible
        ''' </summary>
        ''' <param name="range"></param>
        ''' <param name="type"></param>
        Public Property RangeIsVisible(ByVal range As String, ByVal type As ColumnsOrRows) As Boolean Implements IDisplaySpreadsheetTable.RangeIsVisible
            Get
                ' Defaults to False, so an unresolvable range, an unknown type value or any error
                ' reports the range as hidden.
                Dim returnValue As Boolean
                Try
                    _workbookView.GetLock()
                    ' Resolution order is defined name first, then an address through the display
                    ' range.
                    Dim sheetRange As SpreadsheetGear.IRange = GetRange(range)
                    If sheetRange IsNot Nothing Then
                        Try
                            Select Case type
                                Case ColumnsOrRows.Columns
                                    ' Only the entire-column or entire-row Hidden state is
                                    ' checked, not the cell's own width or height.
                                    returnValue = Not sheetRange.EntireColumn.Hidden
                                Case ColumnsOrRows.Rows
                                    returnValue = Not sheetRange.EntireRow.Hidden
                            End Select
                        Catch
                            returnValue = False
                        End Try
                    Else
                        returnValue = False
                    End If
                Catch

                Finally
                    _workbookView.ReleaseLock()
                End Try

                Return returnValue
            End Get
            Set(ByVal value As Boolean)
                ' Resolved before the lock is taken; GetNamedRange locks the view on its own.
                Dim sheetRange As SpreadsheetGear.IRange = GetRange(range)
                If sheetRange IsNot Nothing Then
                    Try
                        _workbookView.GetLock()
                        ' Protection belongs to the range's own worksheet, which may differ from
                        ' the active one; it is lifted for the change and restored afterwards.
                        Dim [protected] As Boolean = sheetRange.Worksheet.ProtectContents
                        sheetRange.Worksheet.ProtectContents = False
                        Select Case type
                            Case ColumnsOrRows.Columns
                                ' The value means visible, so True un-hides and False hides the
                                ' whole columns or rows of the range.
                                sheetRange.EntireColumn.Hidden = Not value
                            Case ColumnsOrRows.Rows
                                sheetRange.EntireRow.Hidden = Not value
                        End Select
                        sheetRange.Worksheet.ProtectContents = [protected]
                    Catch
                    Finally
                        _workbookView.ReleaseLock()
                    End Try
                End If
            End Set
        End Property

        Public Property DisplayWorksheet() As String Implements IDisplaySpreadsheetTable.DisplayWorksheet
            Get
                Return _displayWorksheet
            End Get
            Set(ByVal value As String)
                ' The name is stored before any checks, so the getter returns it even when
                ' creating or showing the sheet fails.
                _displayWorksheet = value
                Try
                    _workbookView.GetLock()
                    ' The lookup ignores case, so "data" matches an existing "Data" and no
                    ' duplicate is created.
                    If Not WorkbookContainsWorksheet(_workbook, _displayWorksheet) Then
                        ' Create the worksheet if it doesn't exist
                        Dim sheet As SpreadsheetGear.IWorksheet
                        ' A new sheet is added and then renamed. If renaming fails, the new sheet
                        ' is deleted and the error rethrown, so no stray sheet remains.
                        sheet = _workbook.Worksheets.Add()
                        Try
                            sheet.Name = _displayWorksheet
                        Catch
                            sheet.Delete()
                            ' The rethrow reaches the outer Catch, which ends the setter without
                            ' changing DisplayReference.
                            Throw
                        End Try
                        sheet = Nothing
                    End If
                    ' Quoting the sheet name allows spaces. The reference covers columns A through
                    ' IV of that sheet, all rows.
                    _workbookView.DisplayReference = "'" + _displayWorksheet + "'!A:IV"
                Catch
                Finally
                    _workbookView.ReleaseLock()
                End Try

            End Set
        End Property

        ''' <summary>
        ''' Compares each worksheet name to worksheetName ignoring case; any error during the scan
        ''' gives False.
        ''' </summary>
        Private Function WorkbookContainsWorksheet(ByVal workbook As SpreadsheetGear.IWorkbook, ByVal worksheetName As String) As Boolean
            Try
                For Each xlWorksheet As SpreadsheetGear.ISheet In workbook.Worksheets
                    If String.Equals(xlWorksheet.Name, worksheetName, StringComparison.OrdinalIgnoreCase) Then
                        Return True
                    End If
                Next
            Catch ex As System.Exception
            End Try
            Return False
        End Function


        Public Property ProtectContents() As Boolean Implements IDisplaySpreadsheetTable.ProtectContents
            Get
                ' Reads the active worksheet's flag, not necessarily the display range's sheet,
                ' and does so without taking the view lock.
                Return _workbookView.ActiveWorksheet.ProtectContents()
            End Get
            Set(ByVal value As Boolean)
                Try
                    _workbookView.GetLock()
                    ' Applies only to the view's active worksheet.
                    _workbookView.ActiveWorksheet.ProtectContents() = value
                Catch

                Finally
                    _workbookView.ReleaseLock()
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Builds the same bounding box as BuildDisplayRange from rangeNames, but in a local
        ''' variable, so DisplayRange and column visibility stay unchanged. It then reports whether
        ''' the defined name "name" overlaps that box.
        ''' </summary>
        Public Function ContainsNamedRange(ByVal name As String, ByVal rangeNames As System.Collections.ObjectModel.Collection(Of String)) As Boolean Implements IDisplaySpreadsheetTable.ContainsNamedRange
            ' Null inputs or an empty list give False before any workbook access.
            If name Is Nothing Or rangeNames Is Nothing Then Return False
            If rangeNames.Count = 0 Then Return False
            Dim rangeName As String
            Dim namedRange As SpreadsheetGear.IRange = Nothing
            Dim namedRanges As New Collection(Of SpreadsheetGear.IRange)
            Dim displayRange As SpreadsheetGear.IRange = Nothing
            For Each rangeName In rangeNames
                ' Unknown names are skipped after the first entry, as in BuildDisplayRange.
                namedRange = GetNamedRange(rangeName)
                If displayRange Is Nothing Then
                    displayRange = namedRange
                    namedRanges.Add(namedRange)
                    Continue For
                Else
                    If namedRange Is Nothing Then Continue For
                    namedRanges.Add(namedRange)
                    Dim leftExtension As Long = 0
                    Dim rightExtension As Long = 0
                    Dim topExtension As Long = 0
                    Dim bottomExtension As Long = 0
                    If namedRange.Row < displayRange.Row Then
                        topExtension = namedRange.Row - displayRange.Row
                    End If
                    If namedRange.Row + namedRange.RowCount - 1 > displayRange.Row + displayRange.RowCount - 1 Then
                        bottomExtension = namedRange.Row + namedRange.RowCount - displayRange.Row - 1
                    Else
                        bottomExtension = displayRange.RowCount - 1
                    End If
                    If namedRange.Column < displayRange.Column Then
                        leftExtension = namedRange.Column - displayRange.Column
                    End If
                    If namedRange.Column + namedRange.ColumnCount - 1 > displayRange.Column + displayRange.ColumnCount - 1 Then
                        rightExtension = namedRange.Column + namedRange.ColumnCount - displayRange.Column - 1
                    Else
                        rightExtension = displayRange.ColumnCount - 1
                    End If
                    ' Same extension arithmetic as BuildDisplayRange, with offsets relative to the
                    ' box's current top-left cell.
                    displayRange = displayRange.Cells(topExtension, leftExtension, bottomExtension, rightExtension)
                End If
            Next
            'if not named range exists then return false
            If displayRange Is Nothing Then Return False
            Try
                _workbookView.GetLock()
                ' The key name is looked up in the view's active workbook; an unknown key gives
                ' False.
                Dim keyRange As SpreadsheetGear.IName = _workbookView.ActiveWorkbook.Names(name)
                If keyRange Is Nothing Then Return False
                Dim cellIntersection As SpreadsheetGear.IRange = Nothing
                ' Overlap is tested against the whole bounding box. With ranges B2:C4 and E6, a
                ' key at D5 counts as contained even though it lies in neither range.
                cellIntersection = displayRange.Intersect(keyRange.RefersToRange)
                If cellIntersection Is Nothing Then Return False
                ' Returning from inside Try still runs Finally, so the lock is released on every
                ' path.
                Return True
            Catch
            Finally
                _workbookView.ReleaseLock()
            End Try
            ' Reached only when the intersection test throws.
            Return False
        End Function

        Public Sub SetActiveRange(ByVal reference As String) Implements IDisplaySpreadsheetTable.SetActiveRange
            ' An empty reference selects the first cell of the first row of the display range that
            ' is not hidden. If every row is hidden, the selection is unchanged.
            If String.IsNullOrEmpty(reference) Then
                Try
                    _workbookView.GetLock()
                    ' Needs DisplayRange; when it is Nothing the loop throws and the catch leaves
                    ' the selection as it was.
                    For Each firstVisibleRow As SpreadsheetGear.IRange In DisplayRange.Rows
                        If Not firstVisibleRow.EntireRow.Hidden Then
                            _workbookView.RangeSelection = firstVisibleRow(0, 0)
                            Exit For
                        End If
                    Next
                Catch

                Finally
                    _workbookView.ReleaseLock()
                End Try
            Else
                ' GetRange2 takes the workbook set lock itself; an unresolvable reference leaves
                ' the selection unchanged.
                Dim referenceRange As SpreadsheetGear.IRange = GetRange2(reference)
                If referenceRange IsNot Nothing Then
                    _workbookView.RangeSelection = referenceRange
                End If
            End If
        End Sub

        ''' <summary>
        ''' Selects the cell at the given offsets from the reference's top-left. It returns True
        ''' only when the selection was made.
        ''' </summary>
        Public Function SetActiveRange(ByVal reference As String, ByVal rowOffset As Integer, ByVal colOffset As Integer) As Boolean Implements IDisplaySpreadsheetTable.SetActiveRange
            Dim returnValue As Boolean = True
            Try
                ' Resolution failures inside GetRange2 come back as Nothing and end in False.
                Dim sheetRange As SpreadsheetGear.IRange = GetRange2(reference)
                If sheetRange IsNot Nothing Then
                    Try
                        _workbookView.GetLock()
                        ' The check uses the reference's own top row, not the offset cell.
                        ' Example: display rows 10..19 (Row 10, RowCount 10) and a reference at
                        ' row 20 gives 20 > 19, so False with no selection change.
                        If sheetRange.Row < _displayRange.Row Or sheetRange.Row > _displayRange.Row + _displayRange.RowCount - 1 Then
                            returnValue = False
                        ElseIf sheetRange.Cells(rowOffset, colOffset).EntireRow.Hidden Then
                            returnValue = False
                        Else
                            ' Offsets are relative to the reference's top-left, e.g. (1, 0)
                            ' selects the cell one row below it.
                            _workbookView.RangeSelection = sheetRange.Cells(rowOffset, colOffset)
                        End If
                    Catch
                        ' Also covers a Nothing _displayRange, which makes the row check throw.
                        returnValue = False
                    Finally
                        _workbookView.ReleaseLock()
                    End Try
                Else
                    returnValue = False
                End If
            Catch
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Resolves key in order: defined name, worksheet name (giving its used range),
        ''' "sheet!address", then a plain address on the active worksheet. Any error returns
        ''' Nothing.
        ''' </summary>
        Private Function GetRange2(ByVal key As String) As SpreadsheetGear.IRange
            Try
                ' Locks the workbook set rather than the view, so callers need not hold the view
                ' lock.
                _workbook.WorkbookSet.GetLock()
                Dim definedName As SpreadsheetGear.IName = Nothing
                definedName = _workbook.Names(key)
                If definedName IsNot Nothing Then
                    Return definedName.RefersToRange
                End If
                Dim sheet As SpreadsheetGear.IWorksheet = _workbook.Worksheets(key)
                If sheet IsNot Nothing Then
                    ' A bare sheet name selects that sheet's used range, not the whole sheet.
                    Return sheet.UsedRange
                End If
                'if the above cases fail then get the range or the key
                Try
                    If key.Contains("!") Then
                        ' Only the text before the first "!" is the sheet and the text after it
                        ' the address; anything after a second "!" is dropped.
                        Dim sheetName As String = Split(key, "!")(0)
                        Dim rangeName As String = Split(key, "!")(1)
                        ' Quotes are removed because worksheet lookup takes the bare name, e.g.
                        ' "'My Data'" becomes "My Data".
                        sheet = _workbook.Worksheets(Replace(sheetName, "'", ""))
                        'try again for a potentially different formatted sheetname
                        If sheet Is Nothing Then
                            If sheetName.Contains("]") Then
                                ' Handles a workbook-qualified name. "'[Book1]Data'!B3" yields
                                ' sheet text "'[Book1]Data'", the part after "]" is "Data'", and
                                ' removing quotes leaves "Data".
                                sheetName = Split(sheetName, "]")(1)
                                sheet = _workbook.Worksheets(Replace(sheetName, "'", ""))
                            End If
                        End If
                        ' A sheet still not found makes this line throw, which the inner catch
                        ' turns into Nothing.
                        Return sheet.Range(rangeName)
                    End If
                    ' Without "!", the key is read as an address on whichever sheet the view
                    ' currently shows.
                    Return _workbookView.ActiveWorksheet.Cells(key)
                Catch ex As Exception
                    Return Nothing
                End Try
            Finally
                _workbook.WorkbookSet.ReleaseLock()
            End Try
        End Function

        Public Property IsUserAdded() As Boolean Implements Renvetro.Tables.IDisplaySpreadsheetTable.IsUserAdded
            Get
                ' Any non-Nothing Tag counts as user added, not only the marker string set below.
                Return Not (_workbookView.Tag Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    ' The view's Tag carries the flag, so it is shared with anything else that
                    ' uses that Tag.
                    _workbookView.Tag = "UserAdded"
                Else
                    _workbookView.Tag = Nothing
                End If
            End Set
        End Property

    End Class

End Namespace
