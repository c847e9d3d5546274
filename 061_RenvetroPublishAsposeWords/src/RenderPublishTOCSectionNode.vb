Imports Renvetro.Data
Imports Aspose.Words

Public Class RenderPublishTOCSectionNode
	Inherits RenderPublishSectionNode
	Public Sub New(ByVal publishProvider As AsposePublishProvider, _
	ByVal PublishSectionNodeStack As Stack(Of Renvetro.Publish.PublishSectionNode))
		MyBase.New(publishProvider, PublishSectionNodeStack)
		' A TOC section starts with a section break unless the stack is empty.
		Me.FirstSectionFlag = False
	End Sub
	''' <summary>
	''' Renders a Publish TOC section node to Aspose.Words using a DocumentBuilder object.
	''' The section is rendered first, then a Table of Contents is inserted at the end of the Document.
	''' </summary>
	''' <param name="node">A PublishSectionNode to be rendered</param>
	Public Overrides Sub Execute(ByVal node As PublishNode)

		If Me.PublishSectionNodeStack.Count = 0 Then
			Me.FirstSectionFlag = True
		End If

		MyBase.Execute(node)

		With Me.PublishProvider.AsposeDocumentBuilder

			' The table of contents goes at the end of the document, after the section setup.
			.MoveToDocumentEnd()

			' When Word cannot be started, instructions are written so the reader can update
			' the field by hand.
			If Not InitWordApplication() Then

				.Writeln("Please click below and press F9 to automatically generate the Table of Contents.")

			End If

			.InsertTableOfContents("\o ""1-9"" \h \z \u")

		End With

	End Sub

	''' <summary>
	''' Returns True only when a Word.Application COM object can be created.
	''' </summary>
	Private Function InitWordApplication() As Boolean

		Dim ws As Object = Nothing

		Try
			ws = CreateObject("Word.Application")
		Catch ex As Exception
			'just swallow it
		End Try

		Dim created As Boolean = Not ws Is Nothing

		If created Then
			Try
				ws.GetType().InvokeMember("Quit", System.Reflection.BindingFlags.InvokeMethod, Nothing, ws, Nothing)
			Catch ex As Exception
				'just swallow it
			End Try
			Try
				System.Runtime.InteropServices.Marshal.ReleaseComObject(ws)
			Catch ex As Exception
				'just swallow it
			End Try
			ws = Nothing
		End If

		Return created

	End Function
End Class
