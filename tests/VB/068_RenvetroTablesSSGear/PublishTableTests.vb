Imports System.IO
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml.Packaging
Imports Renvetro.Publish
Imports Xunit

Public Class PublishTableTests

    ' The seed plan's table "Sales Forecast", published in its section's default view
    ' (Plan Body: the definition's print columns), carries its cells into the HTML page (the C1
    ' document that the preview and the PDF render) and into the .docx.
    <Fact>
    Public Sub SeedTableIsPublishedWithItsCells()
        Dim Plan = WordExportTests.NewPlan()
        Dim Document = Renvetro.PrintPlan.Helper.GetPublishDocument(Plan, Nothing)
        Dim Factory As New Renvetro.Core.Publish.PublishProviderFactory
        Dim Html As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".htm")
        Dim Docx As String = Path.ChangeExtension(Html, ".docx")
        Factory.CreateHtmlExportProvider().Go(New Object() {Document, Html})
        Factory.CreateWordDocXExportProvider().Go(New Object() {Document, Docx})

        ' The page's text, without its markup: the row's label and its cells.
        Assert.Contains("ProductSales$50,000$65,000$80,000", Regex.Replace(File.ReadAllText(Html), "<[^>]+>|\s", ""))
        Using Word = WordprocessingDocument.Open(Docx, False)
            Assert.Contains(Word.MainDocumentPart.Document.Body.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.TableRow),
                            Function(r) r.InnerText = "Product Sales$50,000$65,000$80,000")
        End Using
        File.Delete(Html) : File.Delete(Docx)
    End Sub

    ' A table published without one of its columns (print columns A, C and D of A2:D4) takes the
    ' width of its hidden column C from C itself, not from the omitted B.
    <Fact>
    Public Sub HiddenColumnAfterAnOmittedOneKeepsItsOwnWidth()
        Dim Book As New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim Sheet As NPOI.SS.UserModel.ISheet = Book.CreateSheet("Sales")
        For c As Integer = 0 To 3
            Sheet.SetColumnWidth(c, If(c = 1, 10, 30) * 256)
        Next
        Sheet.SetColumnHidden(2, True)
        Dim Name As NPOI.SS.UserModel.IName = Book.CreateName()
        Name.NameName = "db_sales"
        Name.RefersToFormula = "Sales!$A$2:$D$4"
        Dim Xls As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xls")
        Using Out As FileStream = File.Create(Xls)
            Book.Write(Out)
        End Using
        Dim Table As New Renvetro.Tables.SSGear.PublishTable
        Table.SpreadsheetModel = New Renvetro.Tables.SSGear.SpreadsheetModel(New Renvetro.Tables.SSGear.XLSDocument(Xls))
        Dim Definition As New Renvetro.Tables.Definitions.ClassicTableDefinition With {.PrintCols = "A,C:D"}
        Definition.RangeNames.Add("db_sales")
        Table.Display(Definition)
        Dim ColumnA As SpreadsheetGear.IRange = CType(Table.SpreadsheetModel.CurrentWorkbook.InternalImplementationObject, SpreadsheetGear.IWorkbook).Worksheets("Sales").Cells("A1").EntireColumn
        Assert.Equal(3 * ColumnA.Width, Table.GetTableWidthInPoints())
        File.Delete(Xls)
    End Sub

End Class
