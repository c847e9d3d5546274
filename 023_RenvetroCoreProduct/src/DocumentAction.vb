' Builds a document action from the stored XML through the resource factory and runs it on the
' same event, passing the current document as creation config.
Imports System.ComponentModel
Imports Renvetro.Collections
Imports Renvetro.Document
Imports Renvetro.Factory
Imports Renvetro.Fact

<DefaultProperty("Xml")> Public Class DocumentAction
	Implements IDocumentAction

	Public ResourceFactory As IResourceFactory
	Public Xml As Xml.XmlElement

	Public Overridable Sub Run(ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs) Implements Renvetro.Document.IDocumentAction.Run
		Dim Action As IDocumentAction
		Dim Config As New Dictionary(Of String, Object)
		'Need to build the createfeature contract here otherwise the view would need to reference Renvetro.Core.Resources
		Config.Add("CurrentDocument", DocumentInfo.Document)

		Action = ResourceFactory.GetObject(Of IDocumentAction)(New Xml.XmlNodeReader(Xml), Config)
		' If the factory returns Nothing, nothing runs and no error is raised.
		If Not Action Is Nothing Then Action.Run(DocumentInfo)
	End Sub
End Class
