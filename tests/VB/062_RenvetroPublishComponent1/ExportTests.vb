Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Renvetro.Core.Product
Imports Xunit

Public Class PublishExportTests

    ' A new plan, as the product's application creates one.
    Private Shared Function NewPlan() As Renvetro.Document.Fenbetix.IPlanDocument
        Dim Product As New Product(Product.GetResourceGroups(Assembly.Load("Renvetro")))
        Product.SerialNumber = New Renvetro.Editions.SerialHelper(Function(Code) False, "Renvetro")
        Dim App As New Renvetro.Core.Windows.Application(Product)
        Dim Context = CType(GetType(Renvetro.Core.Windows.Application).GetField("_DocumentContext", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(App), Renvetro.Document.DocumentContext)
        Assert.True(Context.CreateDocument(String.Empty))
        Return CType(Context.CurrentDocument, Renvetro.Document.Fenbetix.IPlanDocument)
    End Function

    ' A new plan exported as the export wizard does it (its publish document from the print
    ' helper, handed with the file name to the factory's PDF and HTML providers): the PDF is written
    ' and the HTML page holds the plan's topic and its text.
    <Fact>
    Public Sub PlanIsExportedToPdfAndHtml()
        Dim Plan = NewPlan()
        With CType(Plan.ContentModel.Data.DataGroups("Topics")("ExecutiveSummary"), Renvetro.Data.Fenbetix.TopicItem)
            .Text = "<p>Our bakery</p><ul><li>Bread</li><li>Cakes</li></ul>"
            .Save()
        End With
        Dim Factory As New Renvetro.Core.Publish.PublishProviderFactory
        Dim Pdf As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".pdf")
        Dim Html As String = Path.ChangeExtension(Pdf, ".htm")

        Factory.CreatePdfExportProvider().Go(New Object() {Renvetro.PrintPlan.Helper.GetPublishDocument(Plan, Nothing), Pdf})
        Factory.CreateHtmlExportProvider().Go(New Object() {Renvetro.PrintPlan.Helper.GetPublishDocument(Plan, Nothing), Html})

        Assert.Equal("%PDF", File.ReadAllText(Pdf).Substring(0, 4))
        ' The topic, numbered, in the table of contents that links to it, with its bulleted list.
        Dim Page As String = File.ReadAllText(Html)
        Assert.Contains("<a href=""#toc0"">1.0 Executive Summary</a>", Page)
        Assert.Contains("Cakes", Page)
        File.Delete(Pdf) : File.Delete(Html)
    End Sub

    ' A new plan with Sales Forecast B2 = 55000 exported to PDF as the export wizard does it: the text
    ' drawn on each page. Every compressed stream of the file is read with its Adler-32 checksum.
    Private Shared Function PdfPagesOfANewPlan() As String()
        Dim Plan = NewPlan()
        With Plan.SpreadsheetModel.CurrentWorkbook
            Dim Range As Renvetro.Tables.RangeItem = .GetRangeItem("db_sales")
            Range.Rows(1).Cells(1).Value = 55000.0
            .SaveRangeItem(Range)
        End With
        Dim Pdf As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".pdf")
        Call New Renvetro.Core.Publish.PublishProviderFactory().CreatePdfExportProvider().Go(New Object() {Renvetro.PrintPlan.Helper.GetPublishDocument(Plan, Nothing), Pdf})
        Dim Inflate = Function(Data As Byte()) New StreamReader(New ICSharpCode.SharpZipLib.Zip.Compression.Streams.InflaterInputStream(New MemoryStream(Data)), System.Text.Encoding.ASCII).ReadToEnd()
        Using Document = PdfSharp.Pdf.IO.PdfReader.Open(Pdf, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            File.Delete(Pdf)
            For Each Item In Document.Internals.GetAllObjects().OfType(Of PdfSharp.Pdf.PdfDictionary)().Where(Function(d) d.Stream IsNot Nothing AndAlso d.Elements.GetName("/Filter") = "/FlateDecode")
                Inflate(Item.Stream.Value)
            Next
            Return Document.Pages.Cast(Of PdfSharp.Pdf.PdfPage).Select(Function(p) System.Text.Encoding.ASCII.GetString(p.Contents.CreateSingleContent().Stream.UnfilteredValue)).ToArray()
        End Using
    End Function

    ' A column's width in percent is a share of the space the table stands in (062's
    ' RenderTableFactory scales it by the table's own percentage), so the Sales Forecast figures
    ' keep to one line in the PDF.
    <Fact>
    Public Sub PdfTableColumnsHoldTheirFiguresOnOneLine()
        Dim Pages As String() = PdfPagesOfANewPlan()

        Assert.Contains("($55,000) Tj", Pages(2))
        Assert.Contains("($112,000) Tj", Pages(2))
    End Sub

    ' The PDF's footers number its pages 1, 2, 3 as they follow in the document, and
    ' its compressed streams read without a checksum error.
    <Fact>
    Public Sub PdfPagesAreNumberedInTurnAndTheirStreamsRead()
        Dim Pages As String() = PdfPagesOfANewPlan()

        Assert.Equal(3, Pages.Length)
        For i As Integer = 0 To 2
            Assert.Contains("(Page " & (i + 1) & ") Tj", Pages(i))
        Next
    End Sub

End Class
