Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports Xunit

Public Class PowerPointExportTests

    ' The plan exported as the PowerPoint option does it; PowerPoint is reached through
    ' CreateObject. The saved slides are read back: a title slide, then the topic with its text.
    <Fact>
    Public Sub PlanIsExportedToPowerPoint()
        Dim Plan = WordExportTests.NewPlan()
        Dim Ppt As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ppt")

        Dim Factory As New Renvetro.Core.Publish.PublishProviderFactory
        Factory.CreatePPTExportProvider().Go(New Object() {Renvetro.PrintPlan.Helper.GetPublishDocument(Plan, Nothing), Ppt})

        Using Show = PresentationDocument.Open(Ppt, False)
            Dim Texts = Show.PresentationPart.SlideParts.Select(Function(s) s.Slide.InnerText).ToList()
            Dim Topic As String = Texts.First(Function(t) t.Contains("Executive Summary"))
            Assert.Contains("Cakes", Topic)
        End Using
        File.Delete(Ppt)
    End Sub

    ' Exported with no publish document, the show is still saved, its title slide blank.
    <Fact>
    Public Sub ShowIsSavedWithoutAPublishDocument()
        Dim Ppt As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ppt")
        Dim Factory As New Renvetro.Core.Publish.PublishProviderFactory
        Factory.CreatePPTExportProvider().Go(New Object() {Nothing, Ppt})
        Assert.True(File.Exists(Ppt))
        File.Delete(Ppt)
    End Sub

End Class
