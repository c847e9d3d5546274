' Markup extension that builds a relationships object from the Xml element through a new
' RelationshipsFactory on each evaluation.
Imports System.Xml
Imports Renvetro.Xamlish
Imports Renvetro.Data

<Global.System.ComponentModel.DefaultProperty("Xml")>
Public Class Relationships
    Implements Renvetro.Xamlish.IMarkupExtension

    Public Xml As XmlElement


    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Dim factory As New RelationshipsFactory
        Return factory.CreateRelationships(Xml)

    End Function
End Class
