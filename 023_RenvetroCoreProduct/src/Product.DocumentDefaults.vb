' Deserializes document actions from a caller's XML reader and the default relationship collection
' from DefaultRelationships.xml.
Imports Renvetro.Data
Imports Renvetro.Document

Partial Public Class Product

	Public Function GetDocumentAction(ByVal Reader As System.Xml.XmlReader) As Renvetro.Document.IDocumentAction Implements IProduct.GetDocumentAction
		Return GetObject(Of Renvetro.Document.IDocumentAction)(Reader)
	End Function

	''' <summary>
	''' The result depends only on the resource, not on the content model passed in.
	''' </summary>
	Public Function GetDefaultRelationships(ByVal ContentModel As ContentModel) As Renvetro.Data.IRelationNodeCollection Implements IProduct.GetDefaultRelationships
		Return GetObject(Of Renvetro.Data.IRelationNodeCollection)("DefaultRelationships.xml")

	End Function

End Class
