Imports System.IO
Imports System.Reflection
Imports DocumentFormat.OpenXml.Packaging
Imports Renvetro.Core.Product
Imports Xunit

Public Class WordExportTests

    ''' <summary>A new plan whose executive summary holds a short text, as the program creates it.</summary>
    Friend Shared Function NewPlan(Optional ByRef App As Renvetro.Core.Windows.Application = Nothing) As Renvetro.Document.Fenbetix.IPlanDocument
        Dim Product As New Product(Product.GetResourceGroups(Assembly.Load("Renvetro")))
        Product.SerialNumber = New Renvetro.Editions.SerialHelper(Function(Code) False, "Renvetro")
        App = New Renvetro.Core.Windows.Application(Product)
        Dim Context = CType(GetType(Renvetro.Core.Windows.Application).GetField("_DocumentContext", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(App), Renvetro.Document.DocumentContext)
        Assert.True(Context.CreateDocument(String.Empty))
        Dim Plan = CType(Context.CurrentDocument, Renvetro.Document.Fenbetix.IPlanDocument)
        With CType(Plan.ContentModel.Data.DataGroups("Topics")("ExecutiveSummary"), Renvetro.Data.Fenbetix.TopicItem)
            .Text = "<p>Our bakery</p><ul><li>Bread</li><li>Cakes</li></ul>"
            .Save()
        End With
        Return Plan
    End Function

    ' The plan exported as the Word options do it (the factory's providers, given the publish
    ' document and the file name): the RTF holds the topic's text, the .docx its numbered heading,
    ' the table of contents listing it, and its text.
    <Fact>
    Public Sub PlanIsExportedToRtfAndDocx()
        Dim Plan = NewPlan()
        Dim Factory As New Renvetro.Core.Publish.PublishProviderFactory
        Dim Rtf As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".rtf")
        Dim Docx As String = Path.ChangeExtension(Rtf, ".docx")

        Factory.CreateRtfExportProvider().Go(New Object() {Renvetro.PrintPlan.Helper.GetPublishDocument(Plan, Nothing), Rtf})
        Factory.CreateWordDocXExportProvider().Go(New Object() {Renvetro.PrintPlan.Helper.GetPublishDocument(Plan, Nothing), Docx})

        Dim RtfText As String = File.ReadAllText(Rtf)
        Assert.StartsWith("{\rtf", RtfText)
        Assert.Contains("Our bakery", RtfText)
        Using Word = WordprocessingDocument.Open(Docx, False)
            Dim Body = Word.MainDocumentPart.Document.Body
            Dim Titled = Body.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.Paragraph).Where(Function(p) p.InnerText.EndsWith("1.0 Executive Summary")).ToList()
            ' The table of contents, filled in by Word's post-processing (reached through CreateObject), then the heading.
            Assert.Equal(2, Titled.Count)
            Assert.Equal("Heading1", Titled(1).ParagraphProperties.ParagraphStyleId.Val.Value)
            Assert.Contains("Cakes", Body.InnerText)
        End Using
        File.Delete(Rtf) : File.Delete(Docx)
    End Sub

    ' The table style chosen for a section (057's Tables page) reaches the .docx: Word's
    ' post-processing gives the seed's table in that section the look of Colorful 2 (maroon head).
    <Fact>
    Public Sub SectionTableStyleIsGivenToTheDocxTable()
        Dim Plan = NewPlan()
        With CType(Plan.ContentModel.Data.DataGroups("Sections")("PlanBody"), Renvetro.Data.Sections.SectionItem)
            .TableDefaultStyle = Renvetro.Data.Sections.PublishTableDefaultStyle.Colorful2
            .Save()
        End With
        Dim Docx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".docx")
        Dim Factory As New Renvetro.Core.Publish.PublishProviderFactory
        Factory.CreateWordDocXExportProvider().Go(New Object() {Renvetro.PrintPlan.Helper.GetPublishDocument(Plan, Nothing), Docx})
        Using Word = WordprocessingDocument.Open(Docx, False)
            Dim Head = Word.MainDocumentPart.Document.Body.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.TableRow).First()
            Assert.All(Head.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.Shading), Sub(s) Assert.Equal("800000", s.Fill.Value))
            Assert.NotEmpty(Head.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.Shading))
        End Using
        File.Delete(Docx)
    End Sub

    ' The table of contents field in the .docx carries Word's switches as written, with no stray
    ' character after them.
    <Fact>
    Public Sub TableOfContentsFieldCodeIsWellFormed()
        Dim Docx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".docx")
        Call New Renvetro.Core.Publish.PublishProviderFactory().CreateWordDocXExportProvider().Go(New Object() {Renvetro.PrintPlan.Helper.GetPublishDocument(NewPlan(), Nothing), Docx})
        Using Word = WordprocessingDocument.Open(Docx, False)
            Dim Code = Word.MainDocumentPart.Document.Body.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.FieldCode).Single(Function(f) f.Text.Contains("TOC"))
            Assert.Equal("TOC \o ""1-9"" \h \z \u", Code.Text.Trim())
        End Using
        File.Delete(Docx)
    End Sub

End Class
