' Base class for the renderers that write publish nodes into one Aspose.Words document through the
' provider's shared DocumentBuilder; each subclass implements Execute for one kind of node. The
' section stack handed to the constructor is held by reference, and PublishTitle and
' ApplyPageBreakRule read its top with Peek, so a section must already be pushed when they run;
' the section renderer does that pushing. PublishTitle turns an outline number into a Word heading
' level before writing the title. ApplyPageBreakRule uses the last rendered node, the node's own
' flag and the section's PageBreaking setting to decide whether to start a new page.
Imports Renvetro.Tables
Imports Renvetro.Data
Imports Aspose.Words
Imports System.Windows.Forms
Imports Renvetro.Data.DataItem
Public MustInherit Class RenderPublishNode
	''' <summary>
	''' The text and table renderers call ApplyPageBreakRule first and then set LastNodeRendered, so
	''' the next node's break decision sees this node.
	''' </summary>
	Public MustOverride Sub Execute(ByVal node As PublishNode)

	Private WithEvents _publishProvider As AsposePublishProvider
	Private _publishSectionNodeStack As Stack(Of Renvetro.Publish.PublishSectionNode)

	Public Sub New(ByVal publishProvider As AsposePublishProvider, _
	ByVal PublishSectionNodeStack As Stack(Of Renvetro.Publish.PublishSectionNode))
		Me.PublishProvider = publishProvider
		Me.PublishSectionNodeStack = PublishSectionNodeStack
	End Sub
	Public Sub PublishTitle(ByVal title As String, ByVal refItem As Object, ByVal titleBookmarkID As String)

		' travels the tree until it gets two Decimal Numbers when testing 
		' the OutlineNumbering Field eg 2.2

		Dim noOfDecimalLevels As Integer = -1
		Dim currItem As IOutlineNode

		' Stays "Normal" when no dotted outline number is found; the title is then written in the
		' section's "Normal" style font, if that style exists, instead of a heading style.
		Dim heading As String = "Normal"


		If Not (refItem Is Nothing) Then
			If _
			TypeOf (refItem) Is Renvetro.Data.IOutlineNode Then
				Dim outlineNode As Renvetro.Data.IOutlineNode = CType(refItem, Renvetro.Data.IOutlineNode)
				Dim outlineNumber As String = ""
				If Not outlineNode.OutlineNumber Is Nothing Then
					outlineNumber = outlineNode.OutlineNumber
				End If
				Dim stringArray() As String = outlineNumber.Split(".")
				Dim notWholeNumber As Boolean = False

				currItem = CType(refItem, Renvetro.Data.IOutlineNode)
				' A number without a dot, such as "4", gives a one-element array, so the loop
				' climbs to ancestors until one has a dotted number such as "1.2".
				While stringArray.Length < 2
					' Go up to the parent to find which level it is
					' I Assume that the outlineNumber.Split(".") 
					' array length is equivalent to the decimal level
					notWholeNumber = True
					currItem = currItem.Parent
					' Reaching the root without a dotted number leaves the array at one element,
					' so no level is set and heading stays "Normal".
					If currItem Is Nothing Then
						Exit While
					End If
					' A parent with no outline number keeps the previous string, so its
					' one-element split makes the loop climb again.
					If Not currItem.OutlineNumber Is Nothing Then
						outlineNumber = currItem.OutlineNumber
					End If
					stringArray = outlineNumber.Split(".")
				End While

				If Not outlineNumber Is Nothing And stringArray.Length > 1 Then
					Dim arrayIndex As Integer = stringArray.Length - 1

					' "2.3" gives 1 + 1 = 2 (Heading2); "2.0" ends in zero and gives 1 (Heading1).
					If (Val(stringArray(stringArray.Length - 1)) > 0) Then
						noOfDecimalLevels = arrayIndex + 1
					Else
						noOfDecimalLevels = arrayIndex
					End If

					' Exactly one level is added, however many ancestors were climbed; a parent
					' "1.2" therefore gives 2 + 1 = 3.
					If (notWholeNumber) Then
						noOfDecimalLevels += 1
					End If

					' Levels of 10 or more are capped at 9, the deepest heading style the parse
					' below can name.
					If (noOfDecimalLevels < 10) Then
						heading = noOfDecimalLevels.ToString()
					Else
						heading = "9"
					End If

				End If

				' If the section excludes titles, nothing is written, not even a plain paragraph.
				If PublishSectionNodeStack.Peek.Head.IncludeTitles Then
					If heading <> "Normal" Then
						' The parse ignores case, so "Heading" + "2" becomes
						' StyleIdentifier.Heading2.
						PublishProvider.AsposeDocumentBuilder.CurrentParagraph.ParagraphFormat.StyleIdentifier = CType([Enum].Parse(GetType(StyleIdentifier), "Heading" + heading, True), StyleIdentifier)

						If titleBookmarkID Is Nothing Then
							PublishProvider.AsposeDocumentBuilder.Writeln(title)
						Else
							PublishProvider.AsposeDocumentBuilder.StartBookmark(titleBookmarkID)
							PublishProvider.AsposeDocumentBuilder.Write(title)
							PublishProvider.AsposeDocumentBuilder.EndBookmark(titleBookmarkID)
							PublishProvider.AsposeDocumentBuilder.InsertBreak(BreakType.ParagraphBreak) 'Otherwise changing the StyleName will preceed the Heading by a tab
						End If

						' Resetting to Normal keeps the following body text from inheriting the
						' heading style.
						PublishProvider.AsposeDocumentBuilder.CurrentParagraph.ParagraphFormat.StyleIdentifier = StyleIdentifier.Normal
					Else
						' PushFont/PopFont restores the caller's font after the style font is
						' applied to the title.
						PublishProvider.AsposeDocumentBuilder.PushFont()

						If PublishSectionNodeStack.Peek.Head.Styles.Contains(heading) Then
							ApplyFontToDocumentBuilder(PublishSectionNodeStack.Peek.Head.Styles(heading).Font.Font)
						End If

						If titleBookmarkID Is Nothing Then
							PublishProvider.AsposeDocumentBuilder.Writeln(title)
						Else
							PublishProvider.AsposeDocumentBuilder.StartBookmark(titleBookmarkID)
							PublishProvider.AsposeDocumentBuilder.Write(title)
							PublishProvider.AsposeDocumentBuilder.EndBookmark(titleBookmarkID)
							PublishProvider.AsposeDocumentBuilder.InsertBreak(BreakType.ParagraphBreak) 'Otherwise changing the StyleName will preceed the Heading by a tab
						End If

						PublishProvider.AsposeDocumentBuilder.PopFont()
						PublishProvider.AsposeDocumentBuilder.CurrentParagraph.ParagraphFormat.StyleName = "Normal"
					End If
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' SizeInPoints is used so that fonts measured in other units (for example, pixels) still come
	''' out in points.
	''' </summary>
	Public Sub ApplyFontToDocumentBuilder(ByVal font As System.Drawing.Font)
		PublishProvider.AsposeDocumentBuilder.Font.Name = font.Name
		PublishProvider.AsposeDocumentBuilder.Font.Italic = font.Italic
		PublishProvider.AsposeDocumentBuilder.Font.Bold = font.Bold
		PublishProvider.AsposeDocumentBuilder.Font.Size = font.SizeInPoints
	End Sub
	Public Property PublishSectionNodeStack() As Stack(Of Renvetro.Publish.PublishSectionNode)
		Get
			Return _publishSectionNodeStack
		End Get
		Set(ByVal Value As Stack(Of Renvetro.Publish.PublishSectionNode))
			_publishSectionNodeStack = Value
		End Set
	End Property
	Public Property PublishProvider() As AsposePublishProvider
		Get
			Return _publishProvider
		End Get
		Set(ByVal Value As AsposePublishProvider)
			_publishProvider = Value
		End Set
	End Property

	''' <summary>
	''' Any failure, including Peek on an empty stack (InvalidOperationException), is caught and
	''' gives Nothing, the same result as a missing style; callers test for Nothing.
	''' </summary>
	Public Function GetFontFromCurrentPublishSectionNodeStyles(ByVal styleName As String) As System.Drawing.Font

		Dim tempFont As System.Drawing.Font = Nothing

		Try
			Dim publishSectionNode As Renvetro.Publish.PublishSectionNode = PublishSectionNodeStack.Peek
			If publishSectionNode.Head.Styles.Contains(styleName) Then
				tempFont = publishSectionNode.Head.Styles(styleName).Font.Font
			End If
		Catch ex As Exception
			'just swallow it
		End Try

		Return tempFont

	End Function

	Public Sub ApplyPageBreakRule(ByVal node As PublishNode)

		' Without a previous node there is no break, so the document does not open with a blank
		' page; after a section node the section break has already started a new page.
		If Not PublishProvider.LastNodeRendered Is Nothing Then
			If Not TypeOf PublishProvider.LastNodeRendered Is PublishSectionNode Then
				' The node's own PageBreak flag wins over the section's PageBreaking mode.
				If node.PageBreak Then
					PublishProvider.AsposeDocumentBuilder.InsertBreak(BreakType.PageBreak)
				Else
					Select Case PublishSectionNodeStack.Peek.PageBreaking

						Case Renvetro.Data.Sections.PublishPageBreaking.ChapterPageBreaks
							If node.IsChapter Then
								PublishProvider.AsposeDocumentBuilder.InsertBreak(BreakType.PageBreak)
							End If

						Case Renvetro.Data.Sections.PublishPageBreaking.ItemPageBreaks
							PublishProvider.AsposeDocumentBuilder.InsertBreak(BreakType.PageBreak)

						Case Else
							' In the default mode only a node with the ID "legalpage", in any
							' case, gets a break; the cast assumes the node is a DataItem.
							If (CType(node, Data.DataItem)).ID.ToLower = "legalpage" Then
								PublishProvider.AsposeDocumentBuilder.InsertBreak(BreakType.PageBreak)
							End If

					End Select
				End If
			End If
		End If

	End Sub
End Class
