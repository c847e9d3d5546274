Imports Renvetro.Tables
Imports Renvetro.Tables.HTML
Imports Xunit

Public Class RangeItemTests

    Private Shared Function NewRange(ByVal id As String, ParamArray rows()() As Object) As RangeItem
        Dim range As New RangeItem(id)
        For Each values() As Object In rows
            Dim row As Row = range.Rows.Add()
            For Each value As Object In values
                row.Cells.Add().Value = value
            Next
        Next
        Return range
    End Function

    ' Rows are merged in by their label (a new label becomes a new last row, a matching row gets
    ' the numbers added to its own), a total column is summed after the months, and the block is
    ' written and read back with its numbers kept as numbers.
    <Fact>
    Public Sub MergedSummedAndSerializedBlockKeepsItsValues()
        Dim expenses As RangeItem = NewRange("db_expenses", _
            New Object() {"Rent", 10.0, 20.0, 30.0}, _
            New Object() {"Wages", 1.0, 2.0, 3.0})
        Dim actuals As RangeItem = NewRange("actuals", _
            New Object() {"Wages", 5.0, 6.0, 7.0}, _
            New Object() {"Phone", 4.0, 4.0, 4.0})

        expenses.Merge(actuals, TableRangeMergeAction.Add)
        expenses.SumAndInsertTotalColumn(1, 3)

        Dim copy As New RangeItem
        copy.Deserialize(expenses.Serialize())

        Assert.Equal(3, copy.Rows.Count)
        Assert.Equal(New Object() {"Rent", 10.0, 20.0, 30.0, 60.0}, (From c As Cell In copy.Rows(0).Cells Select c.Value).ToArray())
        Assert.Equal(New Object() {"Wages", 6.0, 8.0, 10.0, 24.0}, (From c As Cell In copy.Rows(1).Cells Select c.Value).ToArray())
        Assert.Equal(New Object() {"Phone", 4.0, 4.0, 4.0, 12.0}, (From c As Cell In copy.Rows(2).Cells Select c.Value).ToArray())
        Assert.Equal("db_expenses", copy.ID)
    End Sub

    ' A block is published as an HTML table and read back by the publishers: the shown text of
    ' each cell, text left and numbers right, the first row's column widths, the row's style class.
    <Fact>
    Public Sub PublishedTableIsReadBackByThePublishers()
        Dim sales As RangeItem = NewRange("db_sales", New Object() {"Units", 1234.5})
        sales.Rows(0).ClassStyleID = "TableFirstRow"
        sales.Rows(0).Cells(1).FormattedText = "1,234.50"
        sales.Columns = New ColumnCollection
        sales.Columns.Add().Width = 90
        sales.Columns.Add().Width = 30

        Dim published As HTMLTableModel = HTMLTableModel.CreateHTMLTableModel(HTMLTableModel.CreateHTMLTableModel(sales).Serialize())

        Dim row As HTMLRow = published.Rows(0)
        Assert.Equal("TableFirstRow", row.Class)
        Assert.Equal(New String() {"Units", "1,234.50"}, (From c In row.Cells Select c.Text).ToArray())
        Dim label As New HTMLInlineStyleParser(row.Cells(0).Style)
        Dim number As New HTMLInlineStyleParser(row.Cells(1).Style)
        Assert.Same(Renvetro.Data.Styles.AlignmentEnumClass.MiddleLeft, label.Alignment)
        Assert.Same(Renvetro.Data.Styles.AlignmentEnumClass.MiddleRight, number.Alignment)
        Assert.Equal(75.0, label.GetWidthValue())
        Assert.Equal("100%", published.Width)
    End Sub

    ' A block given whole to another block's Value, or as its serialized text, replaces that
    ' block's rows with its own.
    <Fact>
    Public Sub BlockGivenAsValueReplacesTheRows()
        Dim sales As RangeItem = NewRange("db_sales", New Object() {"Units", 10.0}, New Object() {"Price", 2.0})
        Dim copy As New RangeItem("copy")
        copy.Value = sales
        Assert.Equal(2, copy.Rows.Count)
        Dim text As New RangeItem("text")
        text.Value = sales.Value
        Assert.Equal(New Object() {"Price", 2.0}, (From c As Cell In text.Rows(1).Cells Select c.Value).ToArray())
    End Sub

    ' A "Table Definitions" sheet with the given number of header columns and a row for each
    ' group name (its ID too); each group is a named row whose first cell holds "saved <group>".
    Private Shared Function LoadDefinitions(ByVal columns As Integer, ByVal ParamArray groups() As String) As Renvetro.Tables.Definitions.TableDefinitions
        Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim data As NPOI.SS.UserModel.ISheet = book.CreateSheet("Data")
        Dim sheet As NPOI.SS.UserModel.ISheet = book.CreateSheet("Table Definitions")
        Dim header As NPOI.SS.UserModel.IRow = sheet.CreateRow(0)
        For c As Integer = 0 To columns - 1
            header.CreateCell(c).SetCellValue("Column " & c)
        Next
        For i As Integer = 0 To groups.Length - 1
            Dim row As NPOI.SS.UserModel.IRow = sheet.CreateRow(i + 1)
            row.CreateCell(0).SetCellValue(groups(i)) : row.CreateCell(2).SetCellValue(groups(i)) : row.CreateCell(4).SetCellValue(groups(i))
            data.CreateRow(i).CreateCell(0).SetCellValue("saved " & groups(i))
            Dim name As NPOI.SS.UserModel.IName = book.CreateName()
            name.NameName = groups(i)
            name.RefersToFormula = "Data!$A$" & (i + 1) & ":$B$" & (i + 1)
        Next
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "RangeItemTests-" & Guid.NewGuid().ToString("N") & ".xls")
        Using file As IO.FileStream = IO.File.Create(path)
            book.Write(file)
        End Using
        Dim model As New Renvetro.Tables.SSGear.SpreadsheetModel(New Renvetro.Tables.SSGear.XLSDocument(path))
        Return New Renvetro.Tables.Definitions.ClassicTableDefinition().GetTableDefinitions(model.CurrentWorkbook)
    End Function

    ' Each definition reads its last saved ID from its own database group.
    <Fact>
    Public Sub DefinitionsReadTheirOwnLastSavedIDs()
        Dim definitions As Renvetro.Tables.Definitions.TableDefinitions = LoadDefinitions(29, "dbg_sales", "dbg_costs")
        Assert.Equal("saved dbg_sales", CType(definitions("dbg_sales"), Renvetro.Tables.Definitions.ClassicTableDefinition).LastSavedID)
        Assert.Equal("saved dbg_costs", CType(definitions("dbg_costs"), Renvetro.Tables.Definitions.ClassicTableDefinition).LastSavedID)
    End Sub

    ' A sheet that ends with the view group column (29), before the view text column, still
    ' loads its definitions.
    <Fact>
    Public Sub SheetOfThirtyColumnsLoadsItsDefinitions()
        Assert.Equal(1, LoadDefinitions(30, "dbg_sales").Count)
    End Sub

    ' A "," culture swaps the separators of numbers written with "." for decimals only; a number
    ' written for it and prose stay as they are.
    <Fact>
    Public Sub CultureChangesOnlyNumbersWrittenTheOtherWay()
        Dim sales As RangeItem = NewRange("db_sales", New Object() {"3.5", "1,234.5", "1.234,5", "Sales, net."})
        sales.ApplyCultureToCellValues(New Globalization.CultureInfo("de-DE"))
        Assert.Equal(New Object() {"3,5", "1.234,5", "1.234,5", "Sales, net."}, (From c As Cell In sales.Rows(0).Cells Select c.Value).ToArray())
    End Sub

    ' Column letters count in base 26, so the column after ZZ (701) is AAA (702).
    <Fact>
    Public Sub ThreeLetterColumnIsNumberedAfterZZ()
        Assert.Equal(701, Renvetro.Tables.Definitions.TableDefinition.WorkbookColumnToNumber("ZZ"))
        Assert.Equal(702, Renvetro.Tables.Definitions.TableDefinition.WorkbookColumnToNumber("AAA"))
    End Sub

    Private Class FactoryWithoutPaste
        Inherits CommandFactory
        Public Overrides Function CreateCommand(ByVal commandID As String) As Renvetro.Views.ICommand
            If commandID = "paste" Then Throw New NotSupportedException(commandID)
            Return New Renvetro.Views.NullCommand(commandID)
        End Function
    End Class

    ' A command the factory can't create is reported to the caller, not left out of the table
    ' editor's commands with every command after it.
    <Fact>
    Public Sub DefaultCommandsReportACommandThatCantBeCreated()
        Assert.Throws(Of NotSupportedException)(Function() New FactoryWithoutPaste().CreateDefaultCollection())
    End Sub

End Class
