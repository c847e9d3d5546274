Imports NPOI.HSSF.UserModel
Imports SS = NPOI.SS.UserModel
Imports DravoTec.WinForms
Imports Renvetro.Charts.CFX.Windows.Forms
Imports Renvetro.Core.Editor.Charts
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Tables.SSGear
Imports Renvetro.Views.AlternateViews
Imports Xunit

<Collection("Wizard windows")>
Public Class ChartEditorTests

    ''' <summary>
    ''' Cells are filled from column 0. A Double becomes a numeric cell, any other non-Nothing value
    ''' a string cell, and Nothing leaves no cell, which opens the gaps between the tables. For
    ''' example, row 0 fills A–C and E–F and H–K, leaving D and G empty.
    ''' </summary>
    Private Shared Sub Put(ByVal sheet As SS.ISheet, ByVal r As Integer, ByVal ParamArray values() As Object)
        Dim row As SS.IRow = sheet.CreateRow(r)
        For i As Integer = 0 To values.Length - 1
            If TypeOf values(i) Is Double Then
                row.CreateCell(i).SetCellValue(CDbl(values(i)))
            ElseIf values(i) IsNot Nothing Then
                row.CreateCell(i).SetCellValue(CStr(values(i)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' A plan workbook with a sales table (series in columns), a two-slice share table, a
    ''' two-row bubble table and five chart definitions on it: bar and line (alternate views of
    ''' one group), pie, combination, bubble.
    ''' </summary>
    Private Shared Function OpenChartWorkbook() As SpreadsheetModel
        Dim book As New HSSFWorkbook
        Dim sales As SS.ISheet = book.CreateSheet("Sales")
        ' Rows 0 and 1 hold three tables side by side: sales in A–C, share in E–F and bubble in
        ' H–K. Rows 2 and 3 only continue the sales table.
        Put(sales, 0, "Month", "Widgets", "Gadgets", Nothing, "North", 60.0, Nothing, "Alpha", 10.0, 2.0, 3.0)
        Put(sales, 1, "Jan", 10.0, 5.0, Nothing, "South", 40.0, Nothing, "Beta", 20.0, 4.0, 5.0)
        Put(sales, 2, "Feb", 20.0, 8.0)
        Put(sales, 3, "Mar", 30.0, 12.0)
        ' These named ranges are what the definitions' Data column refers to. db_sales spans
        ' A1:C4: one header row and three months, giving two series (Widgets, Gadgets) of three
        ' points each.
        Dim name As SS.IName = book.CreateName()
        name.NameName = "db_sales"
        name.RefersToFormula = "Sales!$A$1:$C$4"
        name = book.CreateName()
        name.NameName = "db_share"
        name.RefersToFormula = "Sales!$E$1:$F$2"
        name = book.CreateName()
        name.NameName = "db_bubble"
        name.RefersToFormula = "Sales!$H$1:$K$2"
        Dim defs As SS.ISheet = book.CreateSheet("Chart Definitions")
        ' Columns B and D are written as empty strings, not Nothing, so those cells exist but hold
        ' no text.
        Put(defs, 0, "Title", "", "ID", "", "Data", "Format", "Group", "View")
        ' sales_bar and sales_line share the Group "sales_bar" with Views Bar and Line, which
        ' makes them alternate views of one group. The later definitions have no Group or View.
        Put(defs, 1, "Sales", "", "sales_bar", "", "db_sales", "<chartformat><yformat>#,##0</yformat><type>clusterbar</type><dimensions>2</dimensions></chartformat>", "sales_bar", "Bar")
        Put(defs, 2, "Sales", "", "sales_line", "", "db_sales", "<chartformat><yformat>#,##0</yformat><type>line</type><dimensions>2</dimensions></chartformat>", "sales_bar", "Line")
        Put(defs, 3, "Share", "", "share_pie", "", "db_share", "<chartformat><yformat>#,##0</yformat><type>pie</type></chartformat>")
        Put(defs, 4, "Mix", "", "sales_mix", "", "db_sales", "<chartformat><yformat>#,##0</yformat><type>combination</type><CombinationChartTypes><type>line</type><type>clusterbar</type></CombinationChartTypes></chartformat>")
        Put(defs, 5, "Growth", "", "growth_bubble", "", "db_bubble", "<chartformat><yformat>#,##0</yformat><type>bubble</type></chartformat>")
        ' A new name on each run keeps workbooks apart. The file is written and then opened again
        ' by path through XLSDocument.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "ChartEditorTests-" & Guid.NewGuid().ToString("N") & ".xls")
        Using file As IO.FileStream = IO.File.Create(path)
            book.Write(file)
        End Using
        Return New SpreadsheetModel(New XLSDocument(path))
    End Function

    ' The chart editor controller shows a chart item from its definition's table range (bar),
    ' switches to the line alternate view, takes the item's colour set, shows a pie, a
    ' combination and a bubble chart, and the chart's image is made.
    <Fact>
    Public Sub ChartIsShownFromItsTableRangeRetypedRecolouredAndExported()
        Using form As New System.Windows.Forms.Form, editor As New ChartEditor
            form.Controls.Add(editor)
            form.Show()
            Dim controller As New ChartEditorController(editor, OpenChartWorkbook())
            ' The controller is given a settings wrapper over an empty collection before any item
            ' is set.
            controller.ChartSettingsWrapper = New ChartSettingsWrapper(New Renvetro.Data.SettingItemCollection(Of Renvetro.Data.SettingItem))
            Dim chart As Chart = CType(editor.InternalImplementationObject, Chart)

            ' Setting Item looks up the definition by ID and fills the chart from its range. Data
            ' takes the series first, then the point: Data(0,1) is Widgets in Feb = 20 and
            ' Data(1,2) is Gadgets in Mar = 12.
            Dim item As New ChartItem With {.ID = "sales_bar"}
            controller.Item = item
            Assert.Equal(Gallery.Bar, chart.Gallery)
            Assert.False(editor.Use3D)
            Assert.Equal(2, chart.Data.Series)
            Assert.Equal(3, chart.Data.Points)
            Assert.Equal(20.0, chart.Data(0, 1))
            Assert.Equal(12.0, chart.Data(1, 2))
            Assert.Equal("Gadgets", chart.Series(1).Text)
            Assert.Equal("Feb", chart.AxisX.Labels(1))

            ' The other view of the same group is shown with the same data, now as a line:
            ' Data(0,2) is Widgets in Mar = 30.
            editor.Display(CType(controller.ChartDefinitions("sales_line"), IAlternateView))
            Assert.Equal(Renvetro.Charts.ChartTypeEnum.line, editor.ChartType)
            Assert.Equal(30.0, chart.Data(0, 2))

            ' Changing the colour set of the item already shown takes effect at once. Sky gives
            ' palette "Nature.Sky" and ChartColors 3, while the line type is kept.
            item.ChartColorSet = ChartItem.ChartColorSets.Sky
            Assert.Equal("Nature.Sky", chart.Palette)
            Assert.Equal(3.0, editor.ChartColors)
            Assert.Equal(Renvetro.Charts.ChartTypeEnum.line, editor.ChartType)

            editor.ImageFormat = System.Drawing.Imaging.ImageFormat.Png
            ' Create exports the chart in ImageFormat. The PNG's width is then checked against the
            ' chart's own width.
            Dim image As Renvetro.Data.BlobItem = editor.Create()
            Assert.Equal("png", image.Extension)
            IO.File.WriteAllBytes(IO.Path.Combine(IO.Path.GetTempPath(), "j10-chart.png"), image.Data)
            Using png As New System.Drawing.Bitmap(New IO.MemoryStream(image.Data))
                Assert.Equal(chart.Width, png.Width)
            End Using

            ' Here the range's first row is a slice, not a header. North/60 is point 0 and
            ' South/40 is point 1, so Data(0,1) = 40 and label 1 is "South".
            controller.Item = New ChartItem With {.ID = "share_pie"}
            Assert.Equal(Gallery.Pie, chart.Gallery)
            Assert.Equal(1, chart.Data.Series)
            Assert.Equal(40.0, chart.Data(0, 1))
            Assert.Equal("South", chart.AxisX.Labels(1))

            ' The combination types apply to the series in order: line on series 0, which shows as
            ' Gallery.Scatter, and clusterbar on series 1, which shows as Bar.
            controller.Item = New ChartItem With {.ID = "sales_mix"}
            Assert.Equal(Gallery.Scatter, chart.Series(0).Gallery)
            Assert.Equal(Gallery.Bar, chart.Series(1).Gallery)

            ' A bubble chart shown again keeps one legend entry per row, named from its first cell.
            controller.Item = New ChartItem With {.ID = "growth_bubble"}
            ' The same item is shown twice. A legend count of 2 rather than 4 proves that the
            ' second showing does not add entries again; the entries are named Alpha and Beta from
            ' each row's first cell.
            controller.Item = New ChartItem With {.ID = "growth_bubble"}
            Assert.Equal(Gallery.Bubble, chart.Gallery)
            Assert.Equal(2, chart.LegendBox.CustomItems.Count)
            Assert.Equal("Beta", chart.LegendBox.CustomItems(1).Text)
        End Using
    End Sub

    ' A value axis that asks for label notifications keeps its number labels; only date labels
    ' are shown as their day's letter.
    <Fact>
    Public Sub NotifyingValueAxisKeepsNumberLabelsAndLettersDates()
        Using editor As New ChartEditor
            Dim chart As Chart = CType(editor.InternalImplementationObject, Chart)
            ' One series of two points, with only point 1 given a value (1500).
            chart.Data.Series = 1
            chart.Data.Points = 2
            chart.Data(0, 1) = 1500.0
            ' Notify makes the chart raise GetAxisLabel for each Y label. The handler collects
            ' only the labels of AxisY.
            chart.AxisY.Notify = True
            Dim labels As New List(Of String)
            AddHandler chart.GetAxisLabel, Sub(sender As Object, e As AxisLabelEventArgs) If e.Axis Is chart.AxisY Then labels.Add(e.Text)
            ' The export draws the chart into a discarded stream, only so that the label events
            ' are raised.
            chart.Export(FileFormat.Bitmap, New IO.MemoryStream)
            Assert.NotEmpty(labels)
            ' Double.Parse throws on any label that is not a number, which fails the test.
            Assert.All(labels, Sub(text) Double.Parse(text))
            labels.Clear()
            ' With the Date format, every collected label must be exactly one character long.
            chart.AxisY.LabelsFormat.Format = AxisFormat.Date
            chart.Export(FileFormat.Bitmap, New IO.MemoryStream)
            Assert.All(labels, Sub(text) Assert.Equal(1, text.Length))
        End Using
    End Sub

End Class
