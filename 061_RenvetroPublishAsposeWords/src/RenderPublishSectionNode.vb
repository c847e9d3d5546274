' Header and footer helpers for the section renderer, whose Execute moves the builder into the
' primary header or footer and then calls RenderHeaderKludge or RenderFooterKludge. Header text is
' split into plain runs and bracketed tokens. The tokens [PAGE#], [DATE] and [TIME] become live
' Word fields, and everything else is written as text. RenderHeaderFooter lays the left, center
' and right texts out as one three-cell table row instead, and PreprocessHeaderFooterString swaps
' the tokens for fixed text.
Imports System.Windows.Forms
Imports Renvetro.Data
Imports Renvetro.Data.Styles
Imports Renvetro.Data.Sections
Imports Aspose.Words
Imports Renvetro.Tables

Imports Microsoft.VisualBasic.Strings
Partial Public Class RenderPublishSectionNode
	Inherits Renvetro.Publish.AsposeWords.RenderPublishNode

	''' <summary>
	''' Token matching ignores case through ToUpper, so "[page#]" also becomes a PAGE field; unknown
	''' tokens such as "[Foo]" are written literally, brackets included.
	''' </summary>
	Private Sub RenderHeaderFooterText(ByVal text As String)
		Dim HeaderFooterPartList As List(Of String) = GetHeaderFooterPartList(text)
		For Each part As String In HeaderFooterPartList
			Select Case part.ToUpper
				Case "[PAGE#]"
					PublishProvider.AsposeDocumentBuilder.InsertField("PAGE", "")
				Case "[DATE]"
					PublishProvider.AsposeDocumentBuilder.InsertField("DATE", "")
				Case "[TIME]"
					PublishProvider.AsposeDocumentBuilder.InsertField("TIME", "")
				Case Else
					PublishProvider.AsposeDocumentBuilder.Write(part)
			End Select
		Next
	End Sub
	''' <summary>
	''' Splits on brackets: "Page [PAGE#] of x" gives "Page ", "[PAGE#]", " of x". A stray "]"
	''' closes the current piece ("a]b" gives "a]", "b"), and an unclosed "[abc" is kept as a
	''' trailing literal piece. The text must not be Nothing.
	''' </summary>
	Private Function GetHeaderFooterPartList(ByVal text As String) As List(Of String)
		Dim HeaderFooterPartList As New List(Of String)
		Dim newItem As String = ""
		For Each currentChar As String In text
			Select Case currentChar
				Case "["
					' A "[" flushes the text gathered so far, so "[[x]" yields "[" and "[x]".
					If newItem.Length > 0 Then HeaderFooterPartList.Add(newItem)
					newItem = currentChar
				Case "]"
					newItem &= currentChar
					HeaderFooterPartList.Add(newItem)
					newItem = ""
				Case Else
					newItem &= currentChar
			End Select
		Next
		If newItem.Length > 0 Then HeaderFooterPartList.Add(newItem)
		Return HeaderFooterPartList
	End Function
	''' <summary>
	''' Only TextCenter is written, centered, and the item is given a 14 pt Arial font if it has
	''' none, which changes the passed HeaderFooterItem.
	''' </summary>
	Private Sub RenderHeaderKludge(ByVal headerFooter As HeaderFooterItem, Optional ByVal watermarkText As String = "")

		If headerFooter.Font Is Nothing Then
			headerFooter.Font = New StyleFont("Arial", 14, False, False)
		End If

		PublishProvider.AsposeDocumentBuilder.ParagraphFormat.Alignment = ParagraphAlignment.Center

		RenderHeaderFooterText(headerFooter.TextCenter)

		' Writeln("") ends the header paragraph so the token output is not left in an open
		' paragraph.
		PublishProvider.AsposeDocumentBuilder.Writeln("")

	End Sub
	''' <summary>
	''' Footers write only TextRight, right-aligned, and default the item's font to 10 pt Arial.
	''' </summary>
	Private Sub RenderFooterKludge(ByVal headerFooter As HeaderFooterItem, Optional ByVal watermarkText As String = "")

		If headerFooter.Font Is Nothing Then
			headerFooter.Font = New StyleFont("Arial", 10, False, False)
		End If

		PublishProvider.AsposeDocumentBuilder.ParagraphFormat.Alignment = ParagraphAlignment.Right

		RenderHeaderFooterText(headerFooter.TextRight)

		PublishProvider.AsposeDocumentBuilder.Writeln("")

	End Sub

	Private Sub RenderHeaderFooter(ByVal headerFooter As HeaderFooterItem, Optional ByVal watermarkText As String = "")

		Dim _docBuilder As Aspose.Words.DocumentBuilder = PublishProvider.AsposeDocumentBuilder

		' Usable width, for example a 612 pt page with 72 pt margins gives 468 pt.
		Dim totalSectionWidth As Double = _
			_docBuilder.CurrentSection.PageSetup.PageWidth _
			- _docBuilder.CurrentSection.PageSetup.LeftMargin _
			- _docBuilder.CurrentSection.PageSetup.RightMargin

		Dim leftCellWidth As Double
		Dim centerCellWidth As Double
		Dim rightCellWidth As Double

		' All three texts are read through Length here, so none may be Nothing; with left and
		' right empty, center gets 90% (421.2 of 468 pt) even if it is empty too.
		If (headerFooter.TextLeft.Length = 0) And (headerFooter.TextRight.Length = 0) Then
			leftCellWidth = 0.05 * totalSectionWidth
			centerCellWidth = 0.9 * totalSectionWidth
			rightCellWidth = 0.05 * totalSectionWidth
		Else
			' Center longer than both sides gives 25/50/25; empty center gives 49/2/49; otherwise
			' thirds, 156 pt each for 468 pt.
			If (headerFooter.TextCenter.Length > headerFooter.TextRight.Length) And (headerFooter.TextCenter.Length > headerFooter.TextLeft.Length) Then
				leftCellWidth = 0.25 * totalSectionWidth
				centerCellWidth = 0.5 * totalSectionWidth
				rightCellWidth = 0.25 * totalSectionWidth
			ElseIf headerFooter.TextCenter.Length = 0 Then
				leftCellWidth = 0.49 * totalSectionWidth
				centerCellWidth = 0.02 * totalSectionWidth
				rightCellWidth = 0.49 * totalSectionWidth
			Else
				' Otherwise the three cells share the width equally.
				leftCellWidth = totalSectionWidth / 3
				centerCellWidth = totalSectionWidth / 3
				rightCellWidth = totalSectionWidth / 3
			End If
		End If

		' A missing font defaults to 14 pt when there is center text, else 10 pt, and is stored on
		' the item.
		If headerFooter.Font Is Nothing Then
			If (Not headerFooter.TextCenter Is Nothing) AndAlso (headerFooter.TextCenter <> "") Then
				headerFooter.Font = New StyleFont("Arial", 14, False, False)
			Else
				headerFooter.Font = New StyleFont("Arial", 10, False, False)
			End If
		End If


		_docBuilder.StartTable()
		RenderHeaderFooterTextPart(headerFooter.TextLeft, headerFooter.Font.Font, ParagraphAlignment.Left, leftCellWidth)
		RenderHeaderFooterTextPart(headerFooter.TextCenter, headerFooter.Font.Font, ParagraphAlignment.Center, centerCellWidth)
		RenderHeaderFooterTextPart(headerFooter.TextRight, headerFooter.Font.Font, ParagraphAlignment.Right, rightCellWidth)

		' EndRow must come before EndTable to close the single row started by the three InsertCell
		' calls.
		_docBuilder.EndRow()
		_docBuilder.EndTable()

	End Sub

	''' <summary>
	''' A Nothing part leaves the cell empty at its set width; the font set for a part stays on the
	''' builder for what follows.
	''' </summary>
	Private Sub RenderHeaderFooterTextPart(ByVal textPart As String, ByVal font As System.Drawing.Font, ByVal align As ParagraphAlignment, ByVal width As Double)
		Dim _docBuilder As Aspose.Words.DocumentBuilder = PublishProvider.AsposeDocumentBuilder
		With _docBuilder
			.InsertCell()
			.CellFormat.Width = width
			If Not (textPart Is Nothing) Then
				.Font.Name = font.Name
				.Font.Size = font.SizeInPoints
				.Font.Bold = font.Bold
				.Font.Italic = font.Italic
				.CurrentParagraph.ParagraphFormat.Alignment = align
				.Write(textPart)
			End If
		End With
	End Sub

	''' <summary>
	''' Unlike RenderHeaderFooterText, this writes fixed text: time and date are taken now in the
	''' current culture's short formats, and Replace here is case-sensitive, so "[page#]" is left as
	''' is.
	''' </summary>
	Private Function PreprocessHeaderFooterString(ByVal input As String) As String

		PreprocessHeaderFooterString = Replace(input, "[PAGE#]", "[PageNo]")
		PreprocessHeaderFooterString = Replace(PreprocessHeaderFooterString, "[TIME]", Now.ToShortTimeString)
		PreprocessHeaderFooterString = Replace(PreprocessHeaderFooterString, "[DATE]", Date.Today.ToShortDateString)

	End Function

End Class
