' Keeps user-added table definitions as rows of the "userdefinedinfo" worksheet, with three
' columns: ID, last saved ID and title. GetTableDefinitions reads each row into a new instance and
' records the row's position. ReadLastSavedID, SaveTableDefinition and RemoveTableDefinition each
' re-read the sheet through it and then address cells by that position. SaveTableDefinition either
' updates an existing row or rewrites the list with a new row appended, then keeps a worksheet
' named by the title in step by renaming or creating it under a unique name. Display prepares a
' spreadsheet view for that worksheet, and AdjustRowsStrategy inserts or removes rows in a range.
Imports Renvetro.Data
Imports Renvetro.Tables.Interfaces
Imports System.Xml.Serialization

Namespace Definitions

    <XmlRoot("ClassicUserDefinedTableDef")> _
    Public Class ClassicUserDefinedTableDefinition
        Inherits TableDefinition

#Region "Private variables"
        Private _worksheetName As String
        Private _lastSavedID As String
        ''' <summary>
        ''' Zero-based position of this definition's row in the "userdefinedinfo" sheet, assigned by
        ''' GetTableDefinitions.
        ''' </summary>
        Private _rowIndex As Integer
        Private _printArea As String
#End Region

#Region "Constuctors"
        Public Sub New()

        End Sub
#End Region

#Region "Public Properties"
        Public Property PrintArea() As String
            Get
                Return Me._printArea
            End Get
            Set(ByVal Value As String)
                Me._printArea = Value
            End Set
        End Property
        ''' <summary>
        ''' Exposed as Long but stored in an Integer field, so setting a value outside the Integer
        ''' range throws an OverflowException.
        ''' </summary>
        Public Property RowIndex() As Long
            Get
                Return Me._rowIndex
            End Get
            Set(ByVal Value As Long)
                Me._rowIndex = Value
            End Set
        End Property
#End Region

#Region "Public Functions"
        'Adjusts the rows that must be adjusted after the chosen strategy
        Public Overrides Sub AdjustRowsStrategy(ByVal rangeItem As RangeItem, ByVal rowAdjustment As Integer, ByVal tableDefinition As IDefinition, ByVal workbook As IWorkbook)
            ' A positive adjustment inserts rows, a negative one removes rows and zero does
            ' nothing.
            Select Case (rowAdjustment)
                Case Is > 0
                    'Add rows
                    Try
                        'Need this because a user defined could have all empty rows
                        'Came across a vb designer with all empty rows.
                        Dim x As String = rangeItem.Rows(0).Cells(0).Text
                        If x = "" Then
                            'all empty rows
                            Exit Sub
                        End If
                    Catch ex As Exception
                        Exit Sub
                    End Try

                    Dim rangeInsert As String = workbook.GetRangeReference(rangeItem.ID, 0, 0, 1, 0)
                    ' Inserts exactly rowAdjustment rows, for example 3 rows when rowAdjustment is
                    ' 3.
                    workbook.InsertRows(rangeInsert, rowAdjustment)
                Case Is < 0
                    ' For rowAdjustment -2, Math.Abs gives 2, so the reference spans the 2 rows
                    ' that RemoveRows then deletes.
                    Dim rangeRemove As String = workbook.GetRangeReference(rangeItem.ID, 1, 0, Math.Abs(rowAdjustment), 0)
                    workbook.RemoveRows(rangeRemove)
                Case Else
            End Select
        End Sub

        'Displays a user defined table
        Public Overrides Sub Display(ByVal tableView As IDisplayTable)

            ' Any failure is swallowed, so the view may be left with only some of the settings
            ' below applied.
            Try
                'At this point we are assuming a DisplaySpreadsheetTable is being displayed
                If TypeOf (tableView) Is ISpreadsheetView Then
                    Dim displaySpreadsheetView As ISpreadsheetView = tableView
                    With displaySpreadsheetView.DisplaySpreadsheetTable
                        ' Shows the worksheet named by Title, which SaveTableDefinition keeps
                        ' unique within the workbook.
                        .DisplayWorksheet = Title
                        .ProtectContents = False
                        .IsUserAdded = True
                        .FreezePanes(0, 0) = False
                        .ShowTabs = False
                    End With
                    ' Headings and gridlines follow the current workbook's settings rather than
                    ' per-table values.
                    displaySpreadsheetView.ShowHeadings = displaySpreadsheetView.SpreadsheetModel.CurrentWorkbook.ShowHeadings
                    displaySpreadsheetView.ShowGridlines = displaySpreadsheetView.SpreadsheetModel.CurrentWorkbook.ShowGridlines
                End If
            Catch ex As Exception
            End Try
        End Sub

        Public Overrides Function GetTableDefinitions(workbook As IWorkbook) As TableDefinitions
            Dim tableDefinitions As New TableDefinitions()
            Dim tableDefinition As ClassicUserDefinedTableDefinition = Nothing
            Dim rowIndex As Long = -1

            ' Creates the sheet when it is missing, so even a read call changes the workbook.
            If Not workbook.Worksheets.Contains("userdefinedinfo") Then
                workbook.Worksheets.Add("userdefinedinfo")
            End If

            Dim rangeItem As ITableRange = workbook.GetRangeItem("userdefinedinfo", False)
            Try
                ' Only the first row is checked; if it has fewer than three cells, or the sheet
                ' has no rows and the access throws, no definitions are returned.
                If (rangeItem.Rows(0).Cells.Count < 3) Then
                    Return tableDefinitions
                End If
            Catch ex As Exception
                Return tableDefinitions
            End Try


            For Each rowItem As IRow In rangeItem.Rows
                ' Incremented before the Try, so a row that fails to load still uses up an index.
                rowIndex += 1
                With rowItem
                    Try
                        tableDefinition = New ClassicUserDefinedTableDefinition()
                        ' Forwards the new instance's UpdateDataItem event to the workbook; the
                        ' base Dispose removes these handlers.
                        AddHandler tableDefinition.UpdateDataItem, AddressOf workbook.NotifyUpdateDataItem
                        ' Columns 0, 1 and 2 hold the ID, the last saved ID and the title.
                        tableDefinition.ID = .Cells(0).Value
                        tableDefinition.LastSavedID = .Cells(1).Value
                        tableDefinition.Title = .Cells(2).Value
                        tableDefinition.Title = tableDefinition.Title
                        tableDefinition.RowIndex = rowIndex
                        ' A row whose cell read or Add throws is skipped without any error being
                        ' reported.
                        tableDefinitions.Add(tableDefinition)
                    Catch ex As Exception
                    End Try
                End With
            Next
            Return tableDefinitions
        End Function

        ''' <summary>
        ''' Re-reads the whole sheet on each call and returns Nothing when this ID has no row.
        ''' </summary>
        Public Overrides Function ReadLastSavedID(workbook As IWorkbook) As String
            Dim userDefTableDefs As TableDefinitions = GetTableDefinitions(workbook)
            If userDefTableDefs.Contains(Me.ID) Then
                Return userDefTableDefs.Item(Me.ID).LastSavedID
            Else
                Return Nothing
            End If
        End Function

        Public Overrides Sub SaveLastSavedID(workbook As IWorkbook)
            ' Relies on the inherited Save instead of writing to the "userdefinedinfo" sheet.
            Me.Save()
        End Sub

        Public Overrides Sub SaveTableDefinition(workbook As IWorkbook)
            Dim saveSetting As Boolean = workbook.OverwriteLockedCells
            ' Locked cells may be overwritten while writing; the earlier setting is restored at
            ' the end, even after a failure, because the Catch swallows every error.
            workbook.OverwriteLockedCells = True
            Try
                Dim userDefinedInfoRangeItem As RangeItem
                Dim tableDefinition As ClassicUserDefinedTableDefinition = Nothing
                Dim userDefinedTableDefs As TableDefinitions = GetTableDefinitions(workbook)
                Dim tableDefIndex As Integer
                If userDefinedTableDefs.Contains(Me.ID) Then
                    tableDefinition = userDefinedTableDefs.Item(Me.ID)
                    ' An existing definition keeps the row it was read from.
                    tableDefIndex = CInt(tableDefinition.RowIndex)
                Else
                    userDefinedInfoRangeItem = workbook.GetRangeItem("userdefinedinfo", False)
                    ' For a new ID, the sheet is rebuilt from the loaded definitions and then this
                    ' one is appended, so rows that failed to load are dropped and the remaining
                    ' rows are renumbered.
                    userDefinedInfoRangeItem.Rows.Clear()
                    Dim row As IRow
                    Dim cell As ICell
                    For Each tableDef As ClassicUserDefinedTableDefinition In userDefinedTableDefs
                        row = userDefinedInfoRangeItem.Rows.Add
                        cell = row.Cells.Add
                        cell.Value = tableDef.ID
                        cell = Nothing
                        cell = row.Cells.Add
                        cell.Value = tableDef.LastSavedID
                        cell = Nothing
                        cell = row.Cells.Add
                        cell.Value = tableDef.Title
                        cell = Nothing
                        row = Nothing
                    Next
                    row = userDefinedInfoRangeItem.Rows.Add
                    cell = row.Cells.Add
                    cell.Value = Me.ID
                    cell = Nothing
                    cell = row.Cells.Add
                    cell.Value = Me.LastSavedID
                    cell = Nothing
                    cell = row.Cells.Add
                    cell.Value = Me.Title
                    cell = Nothing

                    row = Nothing

                    workbook.SaveRangeItem(userDefinedInfoRangeItem)
                    ' With two loaded definitions at rows 0 and 1, the new row lands at index 2,
                    ' which equals the Count.
                    tableDefIndex = userDefinedTableDefs.Count
                End If

                'Id
                userDefinedInfoRangeItem = workbook.GetRangeItem("userdefinedinfo", tableDefIndex, 0, False)
                ' The ID and the last saved ID are then written cell by cell at row tableDefIndex,
                ' columns 0 and 1.
                userDefinedInfoRangeItem.Value = Me.ID
                workbook.SaveRangeItem(userDefinedInfoRangeItem, tableDefIndex)

                'LastSavedID
                userDefinedInfoRangeItem = workbook.GetRangeItem("userdefinedinfo", tableDefIndex, 1, False)
                userDefinedInfoRangeItem.Value = Me.LastSavedID
                workbook.SaveRangeItem(userDefinedInfoRangeItem, tableDefIndex, 1)

                'Title
                userDefinedInfoRangeItem = workbook.GetRangeItem("userdefinedinfo", tableDefIndex, 2, False)
                ' The title cell is written only when it differs, and errors from the comparison
                ' or the save are ignored.
                Try
                    If userDefinedInfoRangeItem.Value <> Me.Title Then
                        userDefinedInfoRangeItem.Value = Me.Title
                        workbook.SaveRangeItem(userDefinedInfoRangeItem, tableDefIndex, 2)
                    End If
                Catch ex As Exception
                End Try

                If tableDefinition IsNot Nothing Then
                    ' A changed title gets a unique worksheet name, and RenameWorkSheet is called
                    ' with that name and the stored title only when the two differ.
                    If tableDefinition.Title <> Me.Title Then
                        ' see if we need to rename the worksheet
                        Dim newSheetName As String = workbook.Worksheets.GetUniqueWorksheetName(Me.Title)
                        If tableDefinition.Title <> newSheetName Then
                            workbook.Worksheets.RenameWorkSheet(newSheetName, tableDefinition.Title)
                        End If
                        Me.Title = newSheetName
                    End If
                Else
                    ' A new definition gets a worksheet under a unique name derived from its
                    ' title.
                    Dim newSheetName As String = workbook.Worksheets.GetUniqueWorksheetName(Me.Title)

                    ' update the table definition with the new name
                    Me.Title = newSheetName

                    ' create the worksheet to contain this definition
                    workbook.Worksheets.Add(newSheetName)
                End If

                'title - again?
                userDefinedInfoRangeItem = workbook.GetRangeItem("userdefinedinfo", tableDefIndex, 2, False)
                ' Written again because Me.Title may just have been replaced by the unique
                ' worksheet name.
                userDefinedInfoRangeItem.Value = Me.Title
                workbook.SaveRangeItem(userDefinedInfoRangeItem, tableDefIndex, 2)
            Catch
            End Try
            workbook.OverwriteLockedCells = saveSetting
        End Sub

        ''' <summary>
        ''' The stored RowIndex is used as the sheet row, so rows that failed to load are still
        ''' counted.
        ''' </summary>
        Public Overrides Sub RemoveTableDefinition(workbook As IWorkbook)
            Dim tableDefs As TableDefinitions = GetTableDefinitions(workbook)
            If tableDefs.Contains(Me.ID) Then
                Dim index As Integer = CInt(DirectCast(tableDefs.Item(Me.ID), ClassicUserDefinedTableDefinition).RowIndex)
                Dim userDefinedInfoRangeItem As RangeItem = workbook.GetRangeItem("userdefinedinfo", False)
                ' Uses the row position found by a fresh GetTableDefinitions call and does nothing
                ' when the ID is absent.
                userDefinedInfoRangeItem.Rows.RemoveAt(index)
                userDefinedInfoRangeItem.Save()
            End If
        End Sub
#End Region

#Region "Public Overridden Properites"
        Public Overrides Property LastSavedID() As String
            Get
                Return Me._lastSavedID
            End Get
            Set(ByVal Value As String)
                Me._lastSavedID = Value
            End Set
        End Property

        Public Overrides Function ContainsNamedRange(tableView As IDisplayTable, name As String) As Boolean
            ' Tables of this class never report a named range.
            Return False
        End Function

        Public Overrides Property Title() As String
            Get
                Return MyBase.Title
            End Get
            Set(ByVal Value As String)
                MyBase.Title = Value
            End Set
        End Property
#End Region

    End Class

End Namespace
