Imports System.ComponentModel
Imports Renvetro.Events
Imports Renvetro.Document
Imports Renvetro.Core.AppResources
Imports Renvetro.Core.HelpSystem

''' <summary>Provides a simple implementation of an event handler that can display a document help page.  Note: add a document type for the mapping of a document to a particular help page.
''' </summary>
<DefaultProperty("TopicId")> Public Class OnHelp
	Implements Events.IEventHandler(Of System.EventArgs)

	Public TopicId As String
	Public HelpSystem As IHelpSystem

	Public Sub HandleEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Implements Events.IEventHandler(Of System.EventArgs).HandleEvent
		' A Nothing or empty TopicId opens the help contents instead of a topic.
		If String.IsNullOrEmpty(TopicId) Then
			HelpSystem.ShowContents(Sender)
		Else
			HelpSystem.ShowTopic(TopicId, Sender)
		End If
	End Sub
End Class

''' <summary>Provides a simple implementation of an event handler that can display an application resource which can then be displayed by a particular resource viewer.
''' </summary>
   <DefaultProperty("AppResources")> Public Class OnAppResources
       Implements Events.IEventHandler(Of System.EventArgs)

       Public AppResources As IAppResources
       ''' <summary>
       ''' Passed to Go unchanged, even when left as Nothing.
       ''' </summary>
       Public ResourceId As String = Nothing

       Public Sub HandleEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Implements Events.IEventHandler(Of System.EventArgs).HandleEvent
           AppResources.Go(Sender, ResourceId)
       End Sub
   End Class

Public Class OnUpdateDocument
	Implements Renvetro.Events.IEventHandler(Of System.EventArgs)

	Public Action As IDocumentAction
	Public Document As IDocument

	Public Sub HandleEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Implements Events.IEventHandler(Of System.EventArgs).HandleEvent
		' A new DocumentEventArgs is built from the stored Document on each event; the
		' incoming event arguments are ignored.
		Action.Run(New DocumentEventArgs(Document))
	End Sub
End Class

Public Class OnReport
	Implements Events.IEventHandler(Of System.EventArgs)

	Public Reporter As Reports.IReporter
	Public Document As Document.IDocument
	Public ReportId As String

	Public Sub HandleEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Implements Events.IEventHandler(Of System.EventArgs).HandleEvent
		' Sender is forwarded with the stored document and report id; e is ignored.
		Reporter.Go(Document, Sender, ReportId)
	End Sub

End Class
