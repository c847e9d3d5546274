' Builds a RelationNodeCollection from relationship XML, parsing a string into a document first or
' passing an element straight to the collection's Deserialize.
Imports System.Xml

Public Class RelationshipsFactory

    Public Function CreateRelationships(serializedData As String) As RelationNodeCollection

        Dim xmldoc As New XmlDocument
        ' Without a resolver, external DTDs and entities are not fetched during parsing.
        xmldoc.XmlResolver = Nothing

        xmldoc.LoadXml(serializedData)

        Return Me.CreateRelationships(xmldoc.DocumentElement)

    End Function

    Public Function CreateRelationships(xmlElement As XmlElement) As RelationNodeCollection

        Dim collection As RelationNodeCollection
        collection = New RelationNodeCollection
        collection.Deserialize(xmlElement)

        Return collection

    End Function
End Class
