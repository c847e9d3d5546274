Imports System.IO
Imports Aspose.Words

''' <summary>
''' Writes a chart node as its title and its picture, indented like the body text and scaled
''' down to the page width where it is wider.
''' </summary>
Public Class RenderPublishChartNode
	Inherits RenderPublishNode
	Public Sub New(ByVal publishProvider As AsposePublishProvider, _
	ByVal PublishSectionNodeStack As Stack(Of Renvetro.Publish.PublishSectionNode))
		MyBase.New(publishProvider, PublishSectionNodeStack)
	End Sub

	Public Overrides Sub Execute(ByVal node As PublishNode)
		Dim chartNode As PublishImageNode = CType(node, PublishImageNode)
		Me.ApplyPageBreakRule(node)
		Me.PublishProvider.LastNodeRendered = node
		With Me.PublishProvider.AsposeDocumentBuilder
			.MoveToDocumentEnd()
			Me.PublishTitle(node.Title, node.RefItem, Nothing)
			If chartNode.Image IsNot Nothing Then
				Dim indent As Double = ConvertUtil.InchToPoint(CType(Me.PublishSectionNodeStack.Peek.Head.PageSetup.Margins.ContentIndent, Double))
				Dim usableWidth As Double = .PageSetup.PageWidth - .PageSetup.LeftMargin - .PageSetup.RightMargin - indent
				.ParagraphFormat.LeftIndent = indent
				Using ms As New MemoryStream
					chartNode.Image.WriteToStream(ms)
					ms.Position = 0
					Dim picture = .InsertImage(ms)
					If picture.Width > usableWidth AndAlso usableWidth > 0 Then
						picture.Height = picture.Height * usableWidth / picture.Width
						picture.Width = usableWidth
					End If
				End Using
				.InsertBreak(BreakType.ParagraphBreak)
				.ParagraphFormat.LeftIndent = 0
			End If
		End With
	End Sub
End Class
