' Contract for a helper that returns document objects for a file extension or filename,
' initializes and closes documents, and exposes string-keyed default rule and trigger collections,
' document actions, document rules and a settable document context.
Imports System.Xml

Public Interface IDocumentHelper

	Function GetDocumentObject(ByVal Extension As String) As IDocument

	''' <summary>
	''' Context falls back to "Generic" when the caller omits it.
	''' </summary>
	Function GetDocument(ByVal Filename As String, Optional ByVal Context As String = "Generic") As IDocument

	Sub InitDocument(Document As IDocument)

	Sub CloseDocument(Document As IDocument)

	ReadOnly Property Conversion As IDocumentAction

	ReadOnly Property DefaultRules As Dictionary(Of String, Renvetro.Expert.IRuleCollection)

	ReadOnly Property DefaultTriggers As Dictionary(Of String, Renvetro.Expert.ITriggerCollection)

	ReadOnly Property DocumentInitAction As IDocumentAction

	ReadOnly Property NewDocumentAction As IDocumentAction

	ReadOnly Property DataItemInfo As DataItemInfo

	''' <summary>
	''' Selects an action based on the XML content at the reader's current position.
	''' </summary>
	Function GetDocumentAction(ByVal Reader As XmlReader) As IDocumentAction

	ReadOnly Property DocumentRules As Renvetro.Document.DocumentRules

	Property DocumentContext As DocumentContext

End Interface

''' <summary>
''' Has the same signature as GetDocumentObject, so that method can be passed wherever this delegate
''' is expected.
''' </summary>
Public Delegate Function GetDocumentDelegate(ByVal Extension As String) As IDocument
