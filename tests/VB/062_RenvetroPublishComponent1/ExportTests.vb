Imports System.IO
Imports System.Reflection
Imports Renvetro.Core.Product
Imports Xunit

Public Class PublishExportTests

    ' J20: a new plan exported as the export wizard does it (its publish document from the print
    ' helper, handed with the file name to the factory's PDF and HTML providers): the PDF is written
    ' and the HTML page holds the plan's topic and its text.
    <Fact>
    Public Sub PlanIsExportedToPdfAndHtml()
        Dim Product As New Product(Product.GetResourceGroups(Assembly.Load("Renvetro")))
        Product.SerialNumber = New Renvetro.Editions.SerialHelper(Function(Code) False, "Renvetro")
        Dim App As New Renvetro.Core.Windows.Application(Product)
        Dim Context = CType(GetType(Renvetro.Core.Windows.Application).GetField("_DocumentContext", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(App), Renvetro.Document.DocumentContext)
        Assert.True(Context.CreateDocument(String.Empty))
        Dim Plan = CType(Context.CurrentDocument, Renvetro.Document.Fenbetix.IPlanDocument)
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

End Class
