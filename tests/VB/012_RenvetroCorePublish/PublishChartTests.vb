Imports System.Drawing
Imports System.IO
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml.Packaging
Imports Renvetro.Publish
Imports Xunit

Public Class PublishChartTests

    ' The seed plan's chart "Sales by Year", drawn from its table range, is published as a
    ' picture in its section: in the publish document, and so in the HTML page and the Word file.
    <Fact>
    Public Sub SeedChartIsPublishedAsAPicture()
        Dim Plan = WordExportTests.NewPlan()
        Dim Document = Renvetro.PrintPlan.Helper.GetPublishDocument(Plan, Nothing)
        Dim Chart = Document.Nodes.OfType(Of PublishSectionNode).SelectMany(Function(s) s.Nodes.OfType(Of PublishChartNode)).Single()
        Assert.Equal("Sales by Year", Chart.Title)
        Dim Picture As Bitmap = Nothing
        Using Image As New MemoryStream
            Chart.Image.WriteToStream(Image)
            Image.Position = 0
            Picture = New Bitmap(Image)
        End Using
        Assert.True(Picture.Width > 100)

        Dim Factory As New Renvetro.Core.Publish.PublishProviderFactory
        Dim Html As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".htm")
        Dim Docx As String = Path.ChangeExtension(Html, ".docx")
        Factory.CreateHtmlExportProvider().Go(New Object() {Document, Html})
        Factory.CreateWordDocXExportProvider().Go(New Object() {Document, Docx})
        Dim Pictures = Regex.Matches(File.ReadAllText(Html), "data:image/png;base64,([^""]+)").Cast(Of Match)()
        Assert.Contains(Pictures, Function(m) New Bitmap(New MemoryStream(Convert.FromBase64String(m.Groups(1).Value))).Size = Picture.Size)
        Using Word = WordprocessingDocument.Open(Docx, False)
            Assert.Single(Word.MainDocumentPart.ImageParts)
        End Using
        File.Delete(Html) : File.Delete(Docx)
    End Sub

End Class
