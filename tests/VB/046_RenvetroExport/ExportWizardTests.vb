Imports System.IO
Imports System.Windows.Forms
Imports Renvetro.Export
Imports Renvetro.Wizard
Imports Xunit

<Collection("Wizard windows")>
Public Class ExportWizardTests

    Private Shared Function Window() As Form
        Return Application.OpenForms.OfType(Of WizardForm).SingleOrDefault(Function(f) Not f.InvokeRequired)
    End Function

    ' A page of the export wizard: once a view of type T is up, Act on it and press Button.
    Friend Shared Function Page(Of T As Control)(ByVal Act As Action(Of T), Optional ByVal Button As String = "Next >") As Func(Of Boolean)
        Return Function()
                   Dim View As T = If(Window() Is Nothing, Nothing, ActivatorTests.Find(Of T)(Window()))
                   If View Is Nothing Then Return False
                   Act(View)
                   Return ActivatorTests.Click(Window(), Button)
               End Function
    End Function

    ' The export wizard of App.Export played: the option Key chosen, the Pages between, and Finish
    ' pressed without viewing the result.
    Friend Shared Sub Export(ByVal App As Renvetro.Core.Windows.Application, ByVal Key As String, ByVal ParamArray Pages As Func(Of Boolean)())
        Dim Steps As New List(Of Func(Of Boolean)) From {Page(Of Renvetro.Views.Common.ListboxChooser)(Sub(c) c.SelectedKey = Key)}
        Steps.AddRange(Pages)
        Steps.Add(Page(Of FinishExport)(Sub(f) f.ViewAfterExport = False, "Finish"))
        Steps.Add(Function() Window() Is Nothing OrElse ActivatorTests.Click(Window(), "Close"))
        Using ActivatorTests.Script(Steps.ToArray())
            App.Export()
        End Using
    End Sub

    ' The Export command opens the product's export wizard (Export.xml); the PDF option
    ' chosen, its steps follow (what to export, the file, finish), and Finish writes the PDF.
    <Fact>
    Public Sub ChosenOptionWritesThePdf()
        Dim App As Renvetro.Core.Windows.Application = Nothing
        WordExportTests.NewPlan(App)
        Dim Pdf As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".pdf")
        Export(App, "Acrobat", Page(Of DocumentSelection)(Sub(s) s.AllItems = True),
               Page(Of SelectFile)(Sub(f)
                                       Assert.EndsWith(".pdf", f.SelectedFile)
                                       f.SelectedFile = Pdf
                                   End Sub))
        Assert.Equal("%PDF", File.ReadAllText(Pdf).Substring(0, 4))
        File.Delete(Pdf)
    End Sub

    ' The publish XML, Excel and chart image options of the product's export wizard on the
    ' seed plan: the XML holds the plan's chart, the workbook keeps its sheets less the program's
    ' definitions, and the chart "Sales by Year" is written as a picture into the folder chosen.
    <Fact>
    Public Sub PublishXmlWorkbookAndChartImagesAreWritten()
        Dim App As Renvetro.Core.Windows.Application = Nothing
        Dim Plan = WordExportTests.NewPlan(App)
        Dim Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim Xml As String = Path.Combine(Folder, "Plan.xml"), Xls As String = Path.Combine(Folder, "Plan.xls")

        Export(App, "PublishXml", Page(Of DocumentSelection)(Sub(s) s.AllItems = True), Page(Of SelectFile)(Sub(f) f.SelectedFile = Xml))
        Export(App, "Excel", Page(Of SelectFile)(Sub(f) f.SelectedFile = Xls))
        Export(App, "Excel", Page(Of SelectFile)(Sub(f) f.SelectedFile = Xls & "x"))
        Export(App, "Images", Page(Of ItemOfTypeSelection)(Sub(s) s.AllItems = True), Page(Of SelectFolder)(Sub(f) f.SelectedFolder = Folder))

        Dim Published As New System.Xml.XmlDocument
        Published.Load(Xml)
        Assert.Equal("Sales by Year", Published.SelectSingleNode("//PublishChartNode[@ID='SalesChart']/Title").InnerText)
        Using Book = NPOI.SS.UserModel.WorkbookFactory.Create(Xls)
            Dim Sheets = Enumerable.Range(0, Book.NumberOfSheets).Select(Function(i) Book.GetSheetName(i)).ToArray()
            Assert.Contains("Sales", Sheets)
            Assert.DoesNotContain("Chart Definitions", Sheets)
            Assert.IsType(Of NPOI.HSSF.UserModel.HSSFWorkbook)(Book)
        End Using
        ' An .xlsx name is written as Open XML, with the sheets' values.
        Using Book = NPOI.SS.UserModel.WorkbookFactory.Create(Xls & "x")
            Assert.IsType(Of NPOI.XSSF.UserModel.XSSFWorkbook)(Book)
            Assert.Equal("Product Sales", Book.GetSheet("Sales").GetRow(1).GetCell(0).StringCellValue)
        End Using
        Using Picture As New System.Drawing.Bitmap(Path.Combine(Folder, "Sales by Year.Png"))
            Assert.True(Picture.Width > 100)
        End Using
        Directory.Delete(Folder, True)
    End Sub

    ' From the program's start: on the desktop of a new plan, File > Print Preview shows
    ' the plan with its table's cells, and File > Export writes it as a .docx holding the picture of its chart.
    <Fact>
    Public Sub DesktopMenusPreviewAndExportThePlan()
        Dim Docx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".docx")
        Dim Previewed As String = Nothing
        Dim Menu = Function(Name As String) As Func(Of Boolean)
                       Return Function()
                                  Dim Desktop = StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
                                  If Desktop Is Nothing Then Return False
                                  Dim FileMenu = StartupTests.AllControls(Of MenuStrip)(Desktop).Single().Items("FileToolStripMenuItem")
                                  Dim Item = CType(FileMenu, ToolStripMenuItem).DropDownItems(Name)
                                  Desktop.BeginInvoke(New MethodInvoker(AddressOf Item.PerformClick))
                                  Return True
                              End Function
                   End Function
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan, Menu("PrintPreviewToolStripMenuItem"),
                   Function()
                       Dim Preview = StartupTests.OpenForm(Of Renvetro.Publish.Component1.C1PreviewDialog)()
                       If Preview Is Nothing OrElse Preview.C1PrintDocument Is Nothing Then Return False
                       Using Rtf As New MemoryStream
                           Call New C1.C1Preview.Export.RtfExporter With {.Document = Preview.C1PrintDocument}.Export(Rtf)
                           Previewed = System.Text.Encoding.ASCII.GetString(Rtf.ToArray())
                       End Using
                       Preview.Close()
                       Return True
                   End Function, Menu("ExportToolStripMenuItem"),
                   Page(Of Renvetro.Views.Common.ListboxChooser)(Sub(c) c.SelectedKey = "Docx"),
                   Page(Of DocumentSelection)(Sub(s) s.AllItems = True),
                   Page(Of SelectFile)(Sub(f) f.SelectedFile = Docx),
                   Page(Of FinishExport)(Sub(f) f.ViewAfterExport = False, "Finish"),
                   Function() Window() Is Nothing OrElse ActivatorTests.Click(Window(), "Close"),
                   AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)

        Assert.Contains("Executive Summary", Previewed)
        Assert.Contains("$50,000", Previewed)
        Using Word = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(Docx, False)
            Assert.Single(Word.MainDocumentPart.ImageParts)
        End Using
        File.Delete(Docx)
    End Sub

End Class
