Imports NPOI.HSSF.UserModel
Imports SS = NPOI.SS.UserModel
Imports Renvetro.Tables
Imports Renvetro.Tables.Definitions
Imports Renvetro.Tables.SSGear
Imports Xunit

Public Class TableWorkbookTests

    Private Shared Sub Put(ByVal sheet As SS.ISheet, ByVal r As Integer, ByVal ParamArray values() As Object)
        Dim row As SS.IRow = If(sheet.GetRow(r), sheet.CreateRow(r))
        For i As Integer = 0 To values.Length - 1
            If values(i) Is Nothing Then Continue For
            Dim cell As SS.ICell = row.CreateCell(i)
            If TypeOf values(i) Is Double Then
                cell.SetCellValue(CDbl(values(i)))
            ElseIf CStr(values(i)).StartsWith("=") Then
                cell.SetCellFormula(CStr(values(i)).Substring(1))
            Else
                cell.SetCellValue(CStr(values(i)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' A plan workbook as the templates lay it out: a "Sales" table (db_sales, A2:D4, inputs
    ''' unlocked, January in dollars, insert rules in column F) with a total row below it, formula
    ''' templates (fr_sales), and its row on the "Table Definitions" sheet.
    ''' </summary>
    Private Shared Function OpenPlanWorkbook() As SpreadsheetModel
        Dim book As New HSSFWorkbook
        Dim sales As SS.ISheet = book.CreateSheet("Sales")
        Put(sales, 0, "Sales", "Jan", "Feb", "Total")
        Put(sales, 1, "Widgets", 10.0, 20.0, "=B2+C2", Nothing, "2")
        Put(sales, 2, "Gadgets", 5.0, 5.0, "=B3+C3", Nothing, "3")
        Put(sales, 3, "Gizmos", 1.0, 1.0, "=B4+C4", Nothing, "4")
        Put(sales, 4, "Total", "=SUM(B2:B4)", "=SUM(C2:C4)", "=B5+C5")
        For r As Integer = 7 To 9
            Put(sales, r, "reset", Nothing, Nothing, "=B" & r + 1 & "+C" & r + 1)
        Next
        Dim input As SS.ICellStyle = book.CreateCellStyle()
        input.IsLocked = False
        Dim dollars As SS.ICellStyle = book.CreateCellStyle()
        dollars.IsLocked = False
        dollars.DataFormat = book.CreateDataFormat().GetFormat("""$""#,##0.00")
        For r As Integer = 1 To 3
            For c As Integer = 1 To 3
                sales.GetRow(r).GetCell(c).CellStyle = If(c = 1, dollars, input)
            Next
        Next
        Dim name As SS.IName = book.CreateName()
        name.NameName = "db_sales"
        name.RefersToFormula = "Sales!$A$2:$D$4"
        name = book.CreateName()
        name.NameName = "fr_sales"
        name.RefersToFormula = "Sales!$A$8:$D$10"
        Dim definitions As SS.ISheet = book.CreateSheet("Table Definitions")
        Put(definitions, 0, Enumerable.Range(0, 29).Select(Function(i) CObj("Column " & i)).ToArray())
        Dim definition(21) As Object
        definition(0) = "Sales Forecast" : definition(1) = "Sales" : definition(2) = "db_sales" : definition(3) = "db_sales"
        definition(8) = "true" : definition(11) = "A:D" : definition(21) = "F"
        definition(15) = "<FormulaResets><FormulaResetItem TargetRange=""db_sales"" FormulaResetRange=""fr_sales""/></FormulaResets>"
        Put(definitions, 1, definition)
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "TableWorkbookTests-" & Guid.NewGuid().ToString("N") & ".xls")
        Using file As IO.FileStream = IO.File.Create(path)
            book.Write(file)
        End Using
        Return New SpreadsheetModel(New XLSDocument(path))
    End Function

    Private Shared Function Values(ByVal workbook As IWorkbook, ByVal key As String) As String()
        Return (From r As Row In workbook.GetRangeItem(key).Rows _
                Select String.Join("|", (From c As Cell In r.Cells Select CStr(c.Value)).ToArray())).ToArray()
    End Function

    Private Shared Function Definition(ByVal model As SpreadsheetModel) As ClassicTableDefinition
        Dim definitions As TableDefinitions = New TableDefinitionsFactory().CreateDefinitions(model)
        Dim result As ClassicTableDefinition = CType(definitions("db_sales"), ClassicTableDefinition)
        AddHandler model.CurrentWorkbook.GetTableDef, Sub(sender As Object, e As GetDefinitionEventArgs) e.Definition = result
        Return result
    End Function

    ' The table's definition is read from the "Table Definitions" sheet; its block is read as a
    ' RangeItem with computed formulas; a cell saved back recomputes the row and the total; a
    ' formula typed over is reset from the table's template; the currency symbol is changed.
    <Fact>
    Public Sub TableIsReadEditedResetAndGivenAnotherCurrency()
        Dim model As SpreadsheetModel = OpenPlanWorkbook()
        Dim workbook As IWorkbook = model.CurrentWorkbook
        Dim sales As ClassicTableDefinition = Definition(model)
        Assert.Equal("Sales Forecast", sales.Title)
        Assert.Equal(5, sales.InsertRulesCol)
        Assert.Equal("fr_sales", sales.FormulaResets(0).FormulaResetRange)
        Assert.Equal(New String() {"Widgets|10|20|30", "Gadgets|5|5|10", "Gizmos|1|1|2"}, Values(workbook, "db_sales"))

        Dim cell As RangeItem = workbook.GetRangeItem("db_sales", 0, 1)
        cell.Rows(0).Cells(0).Value = 12.0
        workbook.SaveRangeItem(cell, 0, 1)
        Dim typedOver As RangeItem = workbook.GetRangeItem("db_sales")
        typedOver.Rows(1).Cells(3).Formula = Nothing
        typedOver.Rows(1).Cells(3).Value = 99.0
        workbook.SaveRangeItem(typedOver)
        Assert.Equal(New String() {"Widgets|12|20|32", "Gadgets|5|5|99", "Gizmos|1|1|2"}, Values(workbook, "db_sales"))
        Assert.Equal("Total|18|26|44||", Values(workbook, "Sales")(4))

        workbook.FormulaReset(typedOver, 1, 3)
        Assert.Equal("Gadgets|5|5|10", Values(workbook, "db_sales")(1))

        workbook.ApplyCurrencyFormat("€")
        Dim january As SpreadsheetGear.IRange = CType(workbook.InternalImplementationObject, SpreadsheetGear.IWorkbook).Worksheets("Sales").Cells(1, 1)
        Assert.Equal("€12.00", january.Text)
        Assert.Equal("€", workbook.CurrencySymbol)
    End Sub

    ' The table editor shows the table's block; Insert Rows on a middle row of an insert block
    ' adds a zeroed row copied from the row above, marked as a middle row, and the view and the
    ' total follow; Delete Rows removes a middle row again.
    <Fact>
    Public Sub TableEditorInsertsAndDeletesRowsOfTheTable()
        Dim model As SpreadsheetModel = OpenPlanWorkbook()
        Dim sales As ClassicTableDefinition = Definition(model)
        Using form As New System.Windows.Forms.Form, editor As New Renvetro.Tables.SSGear.Windows.Forms.TableEditor
            form.Controls.Add(editor)
            form.Show()
            CType(editor, ISpreadsheetView).SpreadsheetModel = model
            editor.Display(CType(sales, TableDefinition))
            Dim view As SpreadsheetGear.Windows.Forms.WorkbookView = editor.WorkbookView
            Assert.EndsWith("Sales'!A2:D4", view.DisplayReference)

            Dim insert As Renvetro.Tables.Windows.Forms.InsertCommand = CType(editor.Commands("insertRows"), Renvetro.Tables.Windows.Forms.InsertCommand)
            Dim delete As Renvetro.Tables.Windows.Forms.DeleteCommand = CType(editor.Commands("deleteRows"), Renvetro.Tables.Windows.Forms.DeleteCommand)
            insert.InsertRuleColumn = sales.InsertRulesCol
            delete.InsertRuleColumn = sales.InsertRulesCol
            view.RangeSelection = view.ActiveWorksheet.Cells("B3")
            insert.Execute()
            Assert.Equal(New String() {"Widgets|10|20|30", "Inserted Row|0|0|0", "Gadgets|5|5|10", "Gizmos|1|1|2"}, Values(model.CurrentWorkbook, "db_sales"))
            Assert.Equal("3", view.ActiveWorksheet.Cells("F3").Text)
            Assert.EndsWith("Sales'!A2:D5", view.DisplayReference)

            view.RangeSelection = view.ActiveWorksheet.Cells("B4")
            delete.Execute()
            view.RangeSelection = view.ActiveWorksheet.Cells("B2")
            Assert.False(delete.Enabled())
            Assert.Equal(New String() {"Widgets|10|20|30", "Inserted Row|0|0|0", "Gizmos|1|1|2"}, Values(model.CurrentWorkbook, "db_sales"))
            Assert.Equal("Total|11|21|32||", Values(model.CurrentWorkbook, "Sales")(4))
            Assert.EndsWith("Sales'!A2:D4", view.DisplayReference)
        End Using
    End Sub

    ' Insert Rows in the second of two linked blocks (the names the duplicate-insert column
    ' lists): the block listed before it keeps its rows and figures.
    <Fact>
    Public Sub InsertInALaterLinkedBlockLeavesTheBlocksBeforeIt()
        Dim book As New HSSFWorkbook
        Dim sheet As SS.ISheet = book.CreateSheet("Sales")
        Dim input As SS.ICellStyle = book.CreateCellStyle()
        input.IsLocked = False
        Put(sheet, 0, "Units")
        Put(sheet, 1, "Widgets", 10.0)
        Put(sheet, 2, "Gadgets", 20.0)
        Put(sheet, 4, "Prices")
        Put(sheet, 5, "Widgets", 3.0)
        Put(sheet, 6, "Gadgets", 4.0)
        For Each r As Integer In {1, 2, 5, 6}
            sheet.GetRow(r).GetCell(1).CellStyle = input
        Next
        For Each entry As String() In {New String() {"blk_units", "$A$2:$B$3"}, New String() {"blk_prices", "$A$6:$B$7"}}
            Dim name As SS.IName = book.CreateName()
            name.NameName = entry(0)
            name.RefersToFormula = "Sales!" & entry(1)
        Next
        Dim stream As New IO.MemoryStream
        book.Write(stream)
        Dim wb As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbookSet().Workbooks.OpenFromStream(stream)
        Dim helper As New InsertRowsHelper(wb.Worksheets("Sales").Cells(6, 0).EntireRow, 1, 0, New ObjectModel.Collection(Of String) From {"blk_units", "blk_prices"}, wb)
        helper.Execute()
        Dim texts As Func(Of String, String()) = Function(n) wb.Names(n).RefersToRange.Cells.Cast(Of SpreadsheetGear.IRange).Select(Function(c) c.Text).ToArray()
        Assert.Equal(New String() {"Widgets", "10", "Gadgets", "20"}, texts("blk_units"))
        Assert.Equal(New String() {"Widgets", "3", "Inserted Row", "0", "Gadgets", "4"}, texts("blk_prices"))
    End Sub

    ' The workbook saved where its folder does not exist: the caller gets the error instead of
    ' believing that the plan was written.
    <Fact>
    Public Sub SavingIntoAMissingFolderReportsTheFailure()
        Dim stream As New IO.MemoryStream
        Dim book As New HSSFWorkbook
        book.CreateSheet("Sales")
        book.Write(stream)
        Dim wb As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbookSet().Workbooks.OpenFromStream(stream)
        wb.FullName = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"), "Plan.xls")
        Dim workbook As New Workbook(wb)
        Assert.ThrowsAny(Of Exception)(Sub() workbook.Save())
    End Sub

    ' Insert Rows on a block in the sheet's first row has no row above to copy: the insert
    ' fails, and no rows are counted as inserted.
    <Theory, InlineData(False), InlineData(True)>
    Public Sub AFailedInsertCountsNoRowsInserted(ByVal atEnd As Boolean)
        Dim stream As New IO.MemoryStream
        Dim book As New HSSFWorkbook
        Put(book.CreateSheet("Sales"), 0, "Widgets", 10.0)
        book.Write(stream)
        Dim wb As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbookSet().Workbooks.OpenFromStream(stream)
        Dim helper As New InsertRowsHelper(wb.Worksheets("Sales").Cells(0, 0).EntireRow, 1, 0)
        helper.InsertAsLastRowInRange = atEnd
        helper.Execute()
        Assert.Equal(0, helper.RowsInserted)
    End Sub

    ' Two rows inserted as the last rows of a block: the old last row keeps its figures, one
    ' row up, and the two blank inserted rows follow it.
    <Fact>
    Public Sub TwoRowsInsertedAtTheEndKeepTheLastRowsFigures()
        Dim stream As New IO.MemoryStream
        Dim book As New HSSFWorkbook
        Dim sheet As SS.ISheet = book.CreateSheet("Sales")
        Dim input As SS.ICellStyle = book.CreateCellStyle()
        input.IsLocked = False
        Put(sheet, 0, "Widgets", 10.0)
        Put(sheet, 1, "Gadgets", 20.0)
        For Each cell As SS.ICell In sheet.GetRow(0).Cells.Concat(sheet.GetRow(1).Cells)
            cell.CellStyle = input
        Next
        book.Write(stream)
        Dim wb As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbookSet().Workbooks.OpenFromStream(stream)
        Dim helper As New InsertRowsHelper(wb.Worksheets("Sales").Cells(1, 0).EntireRow, 2, 0)
        helper.InsertAsLastRowInRange = True
        helper.Execute()
        Assert.Equal(New String() {"Widgets", "10", "Gadgets", "20", "Inserted Row", "0", "Inserted Row", "0"},
                     wb.Worksheets("Sales").Cells("A1:B4").Cells.Cast(Of SpreadsheetGear.IRange).Select(Function(c) c.Text).ToArray())
    End Sub

    ' Find and replace reaches the tables through the workbook's IReplace: by default whole
    ' cells whatever their case; with partial matching, parts of cells in the given case.
    <Fact>
    Public Sub ReplaceInTablesMatchesWholeCellsOrPartsInCase()
        Dim workbook As Renvetro.FindAndReplace.IReplace = OpenPlanWorkbook().CurrentWorkbook
        workbook.Replace("gadgets", "Sprockets")
        workbook.Replace("gets", "GETS")
        workbook.Replace("Wid", "Bol", True, True)
        workbook.Replace("giz", "Fizz", True, True)
        Assert.Equal(New String() {"Bolgets|10|20|30", "Sprockets|5|5|10", "Gizmos|1|1|2"}, Values(CType(workbook, IWorkbook), "db_sales"))
    End Sub

End Class
