Imports System.Linq
Imports System.IO
Imports System.Xml
Imports Renvetro.Data
Imports Renvetro.Data.Sections
Imports Xunit

Public Class PlanDataTests

    ' A plan's content model, as a plan document fills it from its XML.
    Private Class TestModel
        Inherits ContentModel

        Public Overrides Sub NotifyDocumentCancelEvent(sender As Object, e As DocumentCancelEventArgs)
        End Sub
        Public Overrides Sub NotifyDocumentEvent(Sender As Object, e As DocumentEventArgs)
        End Sub
        Public Overrides Function OpenDocumentInfo(st As Stream) As IDocumentInfo
            Return Nothing
        End Function
        Public Overrides Function OpenDocumentInfo(fileName As String) As IDocumentInfo
            Return Nothing
        End Function
        Public Overrides Function OpenDocument(fileName As String, fullHydration As Boolean) As IDocument
            Return Nothing
        End Function
        Public Overrides Function OpenDocument(st As Stream, fullHydration As Boolean) As IDocument
            Return Nothing
        End Function
        Public Overrides Sub InitializeOutlines()
        End Sub
        Public Overrides Sub InitializeExpertModel()
        End Sub
        Public Overrides Sub NotifyAfterMerge(sender As Object, e As AfterMergeEventArgs)
        End Sub
    End Class

    Private Const PlanXml As String = _
        "<FenbeTix Ver=""10.0.0""><DataGroups><Sections ID=""Sections"">" & _
        "<SectionItem ID=""PlanBody""><Title>Plan Body</Title></SectionItem>" & _
        "<SectionItem ID=""Intro""><Title>Introduction</Title></SectionItem>" & _
        "<SectionItem ID=""Orphan""><Title>Not in the outline</Title></SectionItem>" & _
        "</Sections></DataGroups>" & _
        "<Relationships ID=""Main""><RelationNode ID=""Sections/PlanBody""><RelationNode ID=""Sections/Intro""/>" & _
        "<RelationNode ID=""Sections/Missing""/></RelationNode></Relationships></FenbeTix>"

    ' Items are read from the plan XML into the outline, a title edited through the outline node
    ' reaches both the XML and the node, and the plan is written back with it.
    <Fact>
    Public Sub OutlineIsBuiltFromThePlanXmlAndEditsAreWrittenBack()
        Dim xml As New XmlDocument
        xml.LoadXml(PlanXml)
        Dim model As New TestModel
        model.ExpertModel = New Renvetro.Expert.ExpertModel
        Dim factory As New DataFactoryXML
        model.Data.DataGroups.Add(factory.GetDataItemCollection("Sections", "SectionItem", GetType(SectionItem), _
            CType(xml.SelectSingleNode("/FenbeTix/DataGroups/Sections"), XmlElement)))
        Dim relations As New RelationNodeCollection
        relations.Deserialize(CType(xml.SelectSingleNode("/FenbeTix/Relationships"), XmlElement))
        model.Data.RelationshipGroups.Add(relations)

        Dim outline As IOutlineNodeCollection = New OutlineFactory(Of OutlineNode)(model, relations, Nothing).CreateNodeCollection()

        ' A relation to a missing item gives no node.
        Assert.Equal(1, outline.Count)
        Dim planBody As IOutlineNode = outline(0)
        Assert.Equal("Plan Body", planBody.Title)
        Assert.Equal(1, planBody.Nodes.Count)
        Dim intro As IOutlineNode = planBody.Nodes(0)
        Assert.Equal("Sections/Intro", intro.LongID)
        Assert.Same(planBody, intro.Parent)

        Dim item As SectionItem = CType(intro.GetDataItem(), SectionItem)
        Assert.Equal("Introduction", item.Title)
        item.Title = "Executive Summary"
        item.Save()

        Assert.Equal("Executive Summary", intro.Title)
        Assert.Equal("Executive Summary", xml.SelectSingleNode("//SectionItem[@ID='Intro']/Title").InnerText)
        Assert.Equal(3, xml.SelectNodes("//Sections/SectionItem").Count)
        Assert.True(model.Data.IsDirty)

        Dim written As New XmlDocument
        written.LoadXml(model.Data.Serialize())
        Assert.Equal(1, written.SelectNodes("/FenbeTix/DataGroups/Sections/SectionItem[Title='Executive Summary']").Count)
        Assert.Equal("Sections/Intro", written.SelectSingleNode("/FenbeTix/RelationshipGroups/Relationships/RelationNode/RelationNode/@ID").Value)
    End Sub

    ' A relation node written with a full end tag, as an editor may save it, is read with
    ' all its siblings.
    <Fact>
    Public Sub RelationNodesWithFullEndTagsAreAllRead()
        Dim relations As New RelationNodeCollection
        relations.Deserialize("<Relationships ID=""Main""><RelationNode ID=""Sections/A""></RelationNode>" & _
            "<RelationNode ID=""Sections/B""><RelationNode ID=""Sections/B1""/></RelationNode><RelationNode ID=""Sections/C""/></Relationships>")
        Assert.Equal(3, relations.Count)
        Assert.Equal("Sections/C", relations.Item(2).LongID)
        Assert.Equal(1, relations.Item(1).Nodes.Count)
    End Sub

    ' Items of a union of groups are found by their position across the groups.
    <Fact>
    Public Sub UnionOfGroupsGivesItemsByPosition()
        Dim model As New TestModel
        Dim factory As New DataFactoryXML
        For Each g In {"Sections|A|B", "TOCSections|C|D"}
            Dim parts() As String = g.Split("|"c)
            Dim xml As New XmlDocument
            xml.LoadXml("<" & parts(0) & "><SectionItem ID=""" & parts(1) & """/><SectionItem ID=""" & parts(2) & """/></" & parts(0) & ">")
            model.Data.DataGroups.Add(factory.GetDataItemCollection(parts(0), "SectionItem", GetType(SectionItem), xml.DocumentElement))
        Next
        Dim union As IDataItemCollection = model.Data.DataGroups(New DataGroupsUnion( _
            New DataGroupEnum() {New DataGroupEnum("Sections"), New DataGroupEnum("TOCSections")}, "U", "Union"))
        Assert.Equal("B", union(1).ID)
        Assert.Equal("C", union(2).ID)
        Assert.Equal("D", union(3).ID)
        Assert.Empty(New TestModel().Data.DataGroups(DataGroupsUnion.ALLGROUPS).Cast(Of Object)())
    End Sub

    ' A decimal value is written so that it reads back under a comma culture.
    <Fact>
    Public Sub DecimalValueReadsBackUnderACommaCulture()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.Equal(1.5D, New ObjectSerializer(1.5D).GetValueAsObject())
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ' A section item that cannot write itself, as when its stream fails.
    <Xml.Serialization.XmlRoot("SectionItem")> Public Class UnwritableItem
        Inherits SectionItem
        Public Overrides Sub Serialize(ByRef stream As Stream)
            Throw New IOException("The item could not be written.")
        End Sub
    End Class

    ' An item that fails to write itself fails its group's XML, which is not returned cut short.
    <Fact>
    Public Sub ItemThatFailsToWriteFailsItsGroupXml()
        Dim xml As New XmlDocument
        xml.LoadXml("<Sections ID=""Sections""><SectionItem ID=""A""><Title>A</Title></SectionItem></Sections>")
        Dim group As IDataItemCollection = New DataFactoryXML().GetDataItemCollection("Sections", "SectionItem", GetType(UnwritableItem), xml.DocumentElement)
        Assert.Throws(Of IOException)(Function() group.Serialize())
    End Sub

    Private Class TopicItem
    End Class

    ' When numbering starts at a top-level topic, it and the topics after it are numbered and
    ' earlier topics keep their titles.
    <Fact>
    Public Sub TopLevelTopicsFromTheStartNodeOnAreNumbered()
        Dim nodes As New OutlineNodeCollection(Of OutlineNode)
        For Each t In {"A", "B", "C"}
            Dim node As New OutlineNode
            node.ID = t : node.Title = t : node.CleanTitle = t
            node.DataItemType = GetType(TopicItem)
            nodes.Add(node)
        Next
        nodes.ApplyOutlineNumbers(nodes(1))
        Assert.Equal({"A", "2.0 B", "3.0 C"}, nodes.Cast(Of OutlineNode)().Select(Function(n) n.Title).ToArray())
    End Sub

End Class
