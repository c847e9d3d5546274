Imports Renvetro.Data
Imports Renvetro.Tables
Imports Aspose.Words

Public Class RenderPublishTableNode
	Inherits RenderPublishNode
	'Keeps the last bookmark id
	Public LastBookmarkID As String
	Public Sub New(ByVal publishProvider As AsposePublishProvider, _
	ByVal PublishSectionNodeStack As Stack(Of Renvetro.Publish.PublishSectionNode))
		MyBase.New(publishProvider, PublishSectionNodeStack)
	End Sub

	'Perhaps temp code for rendering a table from a publish node that uses the RenderTableFactory object
	Public Overrides Sub Execute(ByVal node As Renvetro.Publish.PublishNode)

		' Must run before LastNodeRendered is updated, because the rule looks at the previous
		' node.
		Me.ApplyPageBreakRule(node)

		'This line should be an overloaded method 
		Me.PublishProvider.LastNodeRendered = node

		' The title and body bookmarks are built from this unique ID, so they stay unique too.
		Dim tableBookmark As String = AsposePublishProvider.GetUniqueBookmarkID("Table" & CType(node, DataItem).ID, Me.PublishProvider.AsposeDocumentBuilder)
		Dim titleBookmark As String = "Title" & tableBookmark
		Dim bodyBookmark As String = "Body" & tableBookmark

		With Me.PublishProvider.AsposeDocumentBuilder

			.MoveToDocumentEnd()
			.StartBookmark(tableBookmark)

			'Like the code above it serves no useful purpose at the moment
			Dim CurrentParagraph As Aspose.Words.Paragraph = .CurrentParagraph
			' This PushFont is paired with the PopFont further down. Both depend on the same
			' TopicFont check.
			Dim TopicFont As System.Drawing.Font = Me.GetFontFromCurrentPublishSectionNodeStyles("TopicFont")
			If Not TopicFont Is Nothing Then
				Me.PublishProvider.AsposeDocumentBuilder.PushFont()
				ApplyFontToDocumentBuilder(TopicFont)
			End If

			' Removes the space after the title paragraph. Auto spacing is turned back on for
			' the table.
			.ParagraphFormat.SpaceAfterAuto = False
			.ParagraphFormat.SpaceAfter = 0

			Me.PublishTitle("Table: " + node.Title, node.RefItem, titleBookmark)

			.ParagraphFormat.SpaceAfterAuto = True

			Dim tableFactory As New RenderTableFactory(CType(node, PublishTableNode), Me.PublishSectionNodeStack.Peek, Me.PublishProvider.AsposeDocumentBuilder)

			tableFactory.PublishSectionNodeStack = Me.PublishSectionNodeStack

			tableFactory.InsertTable(Nothing, bodyBookmark)

			.ParagraphFormat.LeftIndent = 0

			' LastBookmarkID is set to the name of the bookmark that was actually closed.
			Dim be As BookmarkEnd = .EndBookmark(tableBookmark)
			LastBookmarkID = be.Name
			be = Nothing
			' Word's post-processing gives the table in this bookmark the look of its style.
			Dim styleID As String = If(String.IsNullOrEmpty(node.StyleID), "Table", node.StyleID)
			If Me.PublishSectionNodeStack.Peek.Head.Styles.Contains(styleID) Then
				Me.PublishProvider.MapTableBookmarksToTableStyles(LastBookmarkID) = Me.PublishSectionNodeStack.Peek.Head.Styles(styleID).Tag
			End If

			If Not TopicFont Is Nothing Then
				Me.PublishProvider.AsposeDocumentBuilder.PopFont()
			End If

			' A line break keeps the next node from running into the table.
			.InsertBreak(BreakType.LineBreak)

		End With


	End Sub
End Class
