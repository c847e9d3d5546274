Imports Aspose.Words
Imports Renvetro.Data.Sections

Public Class RenderPublishSectionNode
	Inherits RenderPublishNode

	' Keeps track of first section to prevent a blank page being rendered at the start
	Friend FirstSectionFlag As Boolean = True

	Public Sub New(ByVal publishProvider As AsposePublishProvider, _
	ByVal publishSectionNodeStack As Stack(Of PublishSectionNode))
		MyBase.New(publishProvider, publishSectionNodeStack)
	End Sub
	''' <summary>
	''' Renders a Publish section node to Aspose.Words using a DocumentBuilder object.
	''' Sets the page setup of the current section and renders its header and footer.
	''' </summary>
	''' <param name="node">A PublishSectionNode to be rendered</param>
	Public Overrides Sub Execute(ByVal node As PublishNode)

		' Recording the section here lets the next node's ApplyPageBreakRule skip an extra
		' page break.
		PublishProvider.LastNodeRendered = node
		Dim _section As PublishSectionNode = CType(node, PublishSectionNode)

		'below code is for inserting those styles into the current Publish Section
		'that the parent Publish Section has but that the current Publish Section does
		'not.  Presumably this shouldn't happen on purpose.

		For Each style As Renvetro.Data.Styles.StyleItem In Me.PublishSectionNodeStack.Peek.Head.Styles
			If Not _section.Head.Styles.Contains(style.ID) Then _section.Head.Styles.Add(style)
		Next
		Me.PublishSectionNodeStack.Push(_section)

		With Me.PublishProvider.AsposeDocumentBuilder
			' Every section except the first starts with a new-page section break.
			If Not FirstSectionFlag Then
				.InsertBreak(BreakType.SectionBreakNewPage)
			Else
				FirstSectionFlag = False
			End If

			' An orientation that cannot be applied is ignored, and the page setup is left as
			' it was.
			Try
				'with a portrait pageOrientation there seems to be no difference between the two Orientations
				Select Case _section.Head.PageSetup.PageOrientation
					Case Renvetro.Data.Sections.PageSetup.Orientation.Portrait
						.PageSetup.Orientation = Orientation.Portrait
					Case Renvetro.Data.Sections.PageSetup.Orientation.Landscape
						.PageSetup.Orientation = Orientation.Landscape
				End Select
			Catch ex As Exception
			End Try

			Try
				' Converts inches to points at 72 per inch, so 1.25 becomes 90. All four
				' margins share one Try, so a failure skips the margins after it.
				.PageSetup.BottomMargin = ConvertUtil.InchToPoint(CType(_section.Head.PageSetup.Margins.Bottom, Double))
				.PageSetup.TopMargin = ConvertUtil.InchToPoint(CType(_section.Head.PageSetup.Margins.Top, Double))
				.PageSetup.LeftMargin = ConvertUtil.InchToPoint(CType(_section.Head.PageSetup.Margins.Left, Double))
				.PageSetup.RightMargin = ConvertUtil.InchToPoint(CType(_section.Head.PageSetup.Margins.Right, Double))
			Catch
			End Try

			' Page numbers restart at 1 in every section.
			.CurrentSection.PageSetup.RestartPageNumbering = True
			.CurrentSection.PageSetup.PageStartingNumber = 1
			.CurrentSection.PageSetup.HeaderDistance = 20

			' None writes nothing into this section's header.
			Select Case _section.Head.Header.UseHeaderFooter

				Case HeaderFooterItem.UseHeaderFooterEnum.None
				Case Else
					' This moves the builder into the header or footer. The text and table
					' renderers call MoveToDocumentEnd before they write.
					.MoveToHeaderFooter(HeaderFooterType.HeaderPrimary)
					RenderHeaderKludge(_section.Head.Header, "")
			End Select

			Select Case _section.Head.Footer.UseHeaderFooter

				Case HeaderFooterItem.UseHeaderFooterEnum.None
				Case Else
					.MoveToHeaderFooter(HeaderFooterType.FooterPrimary)
					RenderFooterKludge(_section.Head.Footer, "")
			End Select
		End With

	End Sub

End Class
