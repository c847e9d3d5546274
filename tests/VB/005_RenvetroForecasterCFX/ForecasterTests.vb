Imports System.Windows.Forms
Imports NPOI.HSSF.UserModel
Imports SS = NPOI.SS.UserModel
Imports Renvetro.Tables
Imports Renvetro.Tables.Definitions
Imports Renvetro.Tables.SSGear
Imports Xunit

''' <summary>
''' Runs the forecaster window against a workbook that is built with NPOI and saved as an .xls file
''' in the temp folder. OpenForecastWorkbook lays out a two-row forecast block, names it db_forecast
''' and describes it on a "Table Definitions" sheet, so the definitions factory can build the
''' "Financials" table from that sheet. The test shows the table in a TableEditor, selects a cell of
''' the first row and runs the forecaster command. Execute does not return while the forecaster is
''' open, so a timer started beforehand works the window's controls from the message loop. The saved
''' rows are then read back through the named range.
''' </summary>
<Collection("Wizard windows")>
Public Class ForecasterTests

    ''' <summary>
    ''' A plan workbook with the "Financials" table: a forecast block (db_forecast, A3:N4, inputs
    ''' unlocked) of a label, a total and twelve months, under its column headings.
    ''' </summary>
    Private Shared Function OpenForecastWorkbook() As SpreadsheetModel
        ' HSSFWorkbook writes the older binary .xls format, which matches the .xls file name and
        ' the XLSDocument that reads it back.
        Dim book As New HSSFWorkbook
        Dim sheet As SS.ISheet = book.CreateSheet("Forecast")
        ' The same unlocked style object is shared by every total and month cell of both rows.
        Dim input As SS.ICellStyle = book.CreateCellStyle()
        input.IsLocked = False
        ' Zero-based row 1 is sheet row 2, directly above the block's first row (A3).
        Dim headings As SS.IRow = sheet.CreateRow(1)
        ' r takes the values 2 and 3, which are zero-based, so these are sheet rows 3 and 4, the
        ' rows that $A$3:$N$4 covers.
        For r As Integer = 2 To 3
            Dim row As SS.IRow = sheet.CreateRow(r)
            row.CreateCell(0).SetCellValue(If(r = 2, "Widgets", "Gadgets"))
            For c As Integer = 1 To 13
                ' The headings are written again on each pass of r. Because & binds more loosely
                ' than -, c = 2 gives "M1" and c = 13 gives "M12".
                headings.CreateCell(c).SetCellValue(If(c = 1, "Total", "M" & c - 1))
                ' The total starts at 0 and each month at 100. The final assert still expects "0"
                ' in the total after the forecast.
                row.CreateCell(c).SetCellValue(If(c = 1, 0.0, 100.0))
                row.GetCell(c).CellStyle = input
            Next
        Next
        Dim name As SS.IName = book.CreateName()
        name.NameName = "db_forecast"
        ' Columns A through N are 14 columns: the label, the total and twelve months. This matches
        ' the "A:N" span given in the definition row.
        name.RefersToFormula = "Forecast!$A$3:$N$4"
        Dim definitions As SS.ISheet = book.CreateSheet("Table Definitions")
        Dim header As SS.IRow = definitions.CreateRow(0)
        ' Row 0 gets 29 placeholder headings, columns 0 through 28. The definition itself is in
        ' row 1.
        For c As Integer = 0 To 28
            header.CreateCell(c).SetCellValue("Column " & c)
        Next
        Dim definition As SS.IRow = definitions.CreateRow(1)
        definition.CreateCell(0).SetCellValue("Financial Forecast")
        definition.CreateCell(1).SetCellValue("Forecast")
        ' "Financials" is the key that the test later looks this definition up by. Column 3 ties
        ' it to the named range, and column 11 gives its column span.
        definition.CreateCell(2).SetCellValue("Financials")
        definition.CreateCell(3).SetCellValue("db_forecast")
        definition.CreateCell(11).SetCellValue("A:N")
        ' A new GUID in the name gives each run its own file.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "ForecasterTests-" & Guid.NewGuid().ToString("N") & ".xls")
        Using file As IO.FileStream = IO.File.Create(path)
            book.Write(file)
        End Using
        ' The model opens the file by path only after the Using block has closed the write stream.
        Return New SpreadsheetModel(New XLSDocument(path))
    End Function

    ' The table editor's forecaster command opens the forecaster on the selected row; a 10%
    ' growth rate grows each month from the one before (rounded), and OK saves the row into the
    ' workbook; the window that opened it is enabled again.
    <Fact>
    Public Sub ForecasterAppliesAGrowthRateToTheRowAndSavesIt()
        Dim model As SpreadsheetModel = OpenForecastWorkbook()
        Dim financials As TableDefinition = New TableDefinitionsFactory().CreateDefinitions(model)("Financials")
        ' Every GetTableDef request from the workbook is answered with the same Financials
        ' definition.
        AddHandler model.CurrentWorkbook.GetTableDef, Sub(sender As Object, e As GetDefinitionEventArgs) e.Definition = financials
        Using form As New Form, editor As New Renvetro.Tables.SSGear.Windows.Forms.TableEditor
            form.Controls.Add(editor)
            form.Show()
            ' The model is set through the ISpreadsheetView interface before Display is called on
            ' the definition.
            CType(editor, ISpreadsheetView).SpreadsheetModel = model
            editor.Display(financials)
            ' Sheet row 3 is the block's first row (Widgets), so the forecaster works on that row.
            ' Column D is the second month.
            editor.WorkbookView.RangeSelection = editor.WorkbookView.ActiveWorksheet.Cells("D3")
            Dim command As New Global.Windows.Forms.ForecasterCommand("forecaster", editor)
            Assert.True(command.Enabled())

            ' The tick fires on the UI thread while Execute's window runs its message loop. 300 ms
            ' gives the forecaster time to open.
            Dim timer As New Timer With {.Interval = 300}
            AddHandler timer.Tick, Sub()
                                       ' The timer is stopped first, so the controls are worked
                                       ' only once.
                                       timer.Stop()
                                       ' Single throws unless exactly one forecaster window is
                                       ' open.
                                       Dim forecaster As Form = Application.OpenForms.OfType(Of Renvetro.Forecaster.CFX.ForecasterForm).Single
                                       CType(forecaster.Controls.Find("TrackBar1", True)(0), TrackBar).Value = 10
                                       CType(forecaster.Controls.Find("CheckBox1", True)(0), CheckBox).Checked = True
                                       CType(forecaster.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                   End Sub
            timer.Start()
            command.Execute()
            ' The host form must be enabled again once the forecaster has closed.
            Assert.True(form.Enabled)
        End Using
        Dim widgets As Row = model.CurrentWorkbook.GetRangeItem("db_forecast").Rows(0)
        ' Each month is 10% on the rounded month before it: 100, 110, 121, 133.1→133, 146.3→146,
        ' and so on. 195 × 1.1 = 214.5 shows as 215. An unrounded chain would reach 214 there.
        Assert.Equal(New String() {"Widgets", "0", "100", "110", "121", "133", "146", "161", "177", "195", "215", "237", "261", "287"}, _
                     (From c As Cell In widgets.Cells Select CStr(c.Value)).ToArray())
        ' Cells(3) of the Gadgets row is its second month. It is unchanged at 100, so only the
        ' selected row was rewritten.
        Assert.Equal("100", CStr(model.CurrentWorkbook.GetRangeItem("db_forecast").Rows(1).Cells(3).Value))
    End Sub

End Class
