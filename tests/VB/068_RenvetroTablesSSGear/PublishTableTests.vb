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

End Class
