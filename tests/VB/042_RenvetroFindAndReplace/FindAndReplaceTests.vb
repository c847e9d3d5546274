Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports Renvetro.Data
Imports Renvetro.FindAndReplace
Imports Xunit

Public Class FindAndReplaceTests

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

    ' A text topic of the plan: an item with its HTML text.
    <XmlRoot("TextItem")> Public Class TopicItem
        Inherits PlanItem
        <XmlElement("Text")> Public Property Text As String
    End Class

    Private Const PlanXml As String = _
        "<FenbeTix Ver=""10.0.0""><DataGroups><Text ID=""Text"">" & _
        "<TextItem ID=""Summary""><Title>Summary</Title><Text>&lt;P&gt;The cat sat.&lt;/P&gt;</Text></TextItem>" & _
        "<TextItem ID=""Market""><Title>Market</Title><Text>&lt;P&gt;Cats and a &lt;B&gt;Cat&lt;/B&gt; concatenate.&lt;/P&gt;</Text></TextItem>" & _
        "</Text></DataGroups>" & _
        "<Relationships ID=""Main""><RelationNode ID=""Text/Summary""><RelationNode ID=""Text/Market""/></RelationNode></Relationships></FenbeTix>"

    ' Replace All, as the Find and Replace dialog runs it: the walk starts at the node the host
    ' gives and goes through every text item of the outline; whole words are replaced in each,
    ' whatever their case, and the changed items are saved into the plan.
    <Fact>
    Public Sub ReplaceAllChangesWholeWordsInEveryTextItem()
        Dim xml As New XmlDocument
        Dim outline As IOutlineNodeCollection = NewOutline(xml)

        Dim command As New FindAndReplaceCommand("findAndReplace", Nothing)
        AddHandler command.GetStartNode, Sub(sender As Object, e As GetStartNodeEventArgs) e.StartNode = outline(0)
        command.UseWholeWords = True
        command.UseReplaceAll = True
        command.FindText = "cat"
        command.ReplacementText = "dog"
        command.PerformFindText()

        Assert.True(command.Finished)
        Assert.Equal("<P>The dog sat.</P>", xml.SelectSingleNode("//TextItem[@ID='Summary']/Text").InnerText)
        Assert.Equal("<P>Cats and a <B>dog</B> concatenate.</P>", xml.SelectSingleNode("//TextItem[@ID='Market']/Text").InnerText)
    End Sub

    ' Find, as the Find dialog runs it, tells whether it stopped on a match.
    <Fact>
    Public Sub FindTellsWhetherItStoppedOnAMatch()
        Dim outline As IOutlineNodeCollection = NewOutline(New XmlDocument)
        Dim command As New FindCommand
        AddHandler command.GetStartNode, Sub(sender As Object, e As GetStartNodeEventArgs) e.StartNode = outline(0)
        command.FindText = "concatenate"
        Assert.True(command.PerformFindText())
        Assert.Equal("Market", CType(command.PlanItem, TopicItem).ID)
        command.Clear()
        command.FindText = "dog"
        Assert.False(command.PerformFindText())
    End Sub

    ' Find Next, with no browser selection to search after, goes on to the next item's match.
    <Fact>
    Public Sub FindNextGoesOnToTheNextItem()
        Dim outline As IOutlineNodeCollection = NewOutline(New XmlDocument)
        Dim command As New FindCommand
        AddHandler command.GetStartNode, Sub(sender As Object, e As GetStartNodeEventArgs) e.StartNode = outline(0)
        command.FindText = "cat"
        command.PerformFindText()
        Assert.Equal("Summary", CType(command.PlanItem, TopicItem).ID)
        Assert.True(command.PerformFindText())
        Assert.Equal("Market", CType(command.PlanItem, TopicItem).ID)
    End Sub

    ' The plan's outline, its items read from PlanXml into xml.
    Private Shared Function NewOutline(xml As XmlDocument) As IOutlineNodeCollection
        xml.LoadXml(PlanXml)
        Dim model As New TestModel
        model.ExpertModel = New Renvetro.Expert.ExpertModel
        model.Data.DataGroups.Add(New DataFactoryXML().GetDataItemCollection("Text", "TextItem", GetType(TopicItem), _
            CType(xml.SelectSingleNode("/FenbeTix/DataGroups/Text"), XmlElement)))
        Dim relations As New RelationNodeCollection
        relations.Deserialize(CType(xml.SelectSingleNode("/FenbeTix/Relationships"), XmlElement))
        model.Data.RelationshipGroups.Add(relations)
        Return New OutlineFactory(Of OutlineNode)(model, relations, Nothing).CreateNodeCollection()
    End Function

End Class
