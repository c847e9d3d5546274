' Renders a text topic at the end of the document: it applies the page-break rule, records the
' node as last rendered, and wraps the whole topic in a unique bookmark that holds separate title
' and body bookmarks. Body HTML is inserted after any embedded images are written to disk and
' their src attributes are pointed at those files. The section's content indent is then raised
' onto every body paragraph, and the builder's indent and font are restored for the next node.
Imports Renvetro.Data
Imports Renvetro.Data.DataItem
Imports Aspose.Words
Imports System.IO
Imports System.Windows.Forms


Public Class RenderPublishTextNode
	Inherits RenderPublishNode
	Public Sub New(ByVal publishProvider As AsposePublishProvider, _
	ByVal PublishSectionNodeStack As Stack(Of Renvetro.Publish.PublishSectionNode))
		MyBase.New(publishProvider, PublishSectionNodeStack)
	End Sub

	Public Overrides Sub Execute(ByVal node As Renvetro.Publish.PublishNode)

		Me.ApplyPageBreakRule(node)

		'This line should be an overloaded method 
		Me.PublishProvider.LastNodeRendered = node

		' Title and body bookmarks reuse the unique topic name as a suffix, so a topic bookmark T
		' gives TitleT and BodyT.
		Dim topicBookmark As String = AsposePublishProvider.GetUniqueBookmarkID("Topic" & CType(node, DataItem).ID, Me.PublishProvider.AsposeDocumentBuilder)
		Dim titleBookmark As String = "Title" & topicBookmark
		Dim bodyBookmark As String = "Body" & topicBookmark
		Dim db As Aspose.Words.DocumentBuilder = Me.PublishProvider.AsposeDocumentBuilder

		With db

			.MoveToDocumentEnd()
			.StartBookmark(topicBookmark)


			'I don't see the utility in reading the styles like this
			Dim TopicFont As System.Drawing.Font = Me.GetFontFromCurrentPublishSectionNodeStyles("TopicFont")
			If Not TopicFont Is Nothing Then
				' Paired with the PopFont at the end; both happen only when the section defines a
				' "TopicFont" style.
				Me.PublishProvider.AsposeDocumentBuilder.PushFont()
				ApplyFontToDocumentBuilder(TopicFont)
			End If

			.StartBookmark(titleBookmark)

			' Nothing is passed as the bookmark id because the title is already wrapped in
			' titleBookmark here, so PublishTitle uses Writeln.
			Me.PublishTitle(node.Title, node.RefItem, Nothing)

			.EndBookmark(titleBookmark)
			.StartBookmark(bodyBookmark)

			' The paragraph before the body is captured so the indent walk below knows where to
			' stop going backwards.
			Dim firstParagraph As Aspose.Words.Node = .CurrentParagraph

			'Write body text
			If (node.Text IsNot Nothing) AndAlso (node.Text <> "") Then

				Dim publishTextNode As PublishTextNode = CType(node, PublishTextNode)
				If Not publishTextNode.EmbeddedImages Is Nothing AndAlso publishTextNode.EmbeddedImages.Count > 0 Then
					' Files are written before src is rewritten so InsertHtml can load the images
					' from disk.
					publishTextNode.EmbeddedImages.WriteFiles()
					node.Text = Me.ModifyImageSourceAttributes(node.Text, publishTextNode.EmbeddedImages)
				End If
				publishTextNode = Nothing

				'work around for Aspose.words bug, it kills "strikethrough" of text if it comes after a table 

				node.Text = "<p>" + node.Text + "</p>"

				.InsertHtml(node.Text)

			Else
				' Empty text still gets a paragraph, so the body bookmark spans a paragraph.
				.InsertBreak(BreakType.ParagraphBreak)
			End If

			Dim BodyTextParagraph As Aspose.Words.Node = .CurrentParagraph
			Dim contentIndent As Double = ConvertUtil.InchToPoint(CType(Me.PublishSectionNodeStack.Peek.Head.PageSetup.Margins.ContentIndent, Double))


			If contentIndent > 0 Then

				' Walks back from the last body node to the captured paragraph, raising left
				' indents but never lowering them; with a 36 pt indent, 18 pt becomes 36 and 72 pt
				' stays. Non-paragraph nodes such as tables are stepped over.
				While BodyTextParagraph IsNot firstParagraph
					If TypeOf BodyTextParagraph Is Paragraph Then
						Dim bodyParagraph As Paragraph = CType(BodyTextParagraph, Paragraph)
						If bodyParagraph.ParagraphFormat.LeftIndent < contentIndent Then
							bodyParagraph.ParagraphFormat.LeftIndent = contentIndent
						End If
					End If
					BodyTextParagraph = BodyTextParagraph.PreviousSibling

				End While

			End If

			' After the walk this is the captured first paragraph, which the loop skipped, so it
			' is indented here.
			If TypeOf BodyTextParagraph Is Paragraph Then
				With CType(BodyTextParagraph, Paragraph)
					If .ParagraphFormat.LeftIndent < contentIndent Then
						.ParagraphFormat.LeftIndent = contentIndent
					End If
				End With
			End If

			.EndBookmark(bodyBookmark)
			' The builder's own indent is reset so that the next node does not start indented.
			.ParagraphFormat.LeftIndent = 0

			.EndBookmark(topicBookmark)

			If Not TopicFont Is Nothing Then
				Me.PublishProvider.AsposeDocumentBuilder.PopFont()
			End If
		End With
	End Sub

	Private Function ModifyImageSourceAttributes(ByVal html As String, ByVal blobs As BlobItemCollection) As String

		Dim outHtml As String
		Dim pictureSourcePath As String = ""

		outHtml = html
		Dim WriteFilesDirectory As Object = blobs.WriteFilesDirectory

		If Not WriteFilesDirectory.EndsWith("\") Then WriteFilesDirectory &= "\"

		Try
			WriteFilesDirectory = Replace(WriteFilesDirectory, "\", "/") 'Use A Forward Slash
			Dim newSourcePath As String = "file:///" & WriteFilesDirectory
			outHtml = Replace(outHtml, "src=""", "src=""" & newSourcePath)
			ModifyImageSourceAttributes = outHtml

		Catch ex As Exception
			ModifyImageSourceAttributes = html
		End Try

	End Function
	Private Function StripPathFromImage(ByVal imgPath As String) As String
		Dim result As String = ""

		Return imgPath

	End Function
End Class
