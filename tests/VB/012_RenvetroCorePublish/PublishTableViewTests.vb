Imports Renvetro.Publish
Imports Xunit

Public Class PublishTableViewTests

    ' The monthly tables view chosen for a section (057) reaches its tables; an appendix
    ' view of a table whose definition lists no appendix columns falls back to its print columns.
    <Fact>
    Public Sub AppendixViewWithoutAppendixColumnsKeepsThePrintColumns()
        Dim Plan = WordExportTests.NewPlan()
        With CType(Plan.ContentModel.Data.DataGroups("Sections")("PlanBody"), Renvetro.Data.Sections.SectionItem)
            .TableView = Renvetro.Data.Sections.PublishTableView.AppendixMonthsOnly
            .Save()
        End With
        Dim Document = Renvetro.PrintPlan.Helper.GetPublishDocument(Plan, Nothing)
        Dim Table = Document.Nodes.OfType(Of PublishSectionNode).SelectMany(Function(s) s.Nodes.OfType(Of PublishTableNode)).Single()
        Assert.Contains(">$112,000<", Table.Text)
    End Sub

    ' A plan without topic settings still gets a document visitor.
    <Fact>
    Public Sub VisitorIsCreatedForAPlanWithoutTopicSettings()
        Dim Factory As New Renvetro.Core.Publish.PublishDocumentVisitorFactory(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, New Renvetro.Data.Fenbetix.FenbeTixModel)
        Assert.NotNull(Factory.CreatePublishDocumentVisitor())
    End Sub

End Class
