' Markup extension that builds a data item from the ItemXml element through a new DataItemFactory
' each time it is evaluated.
Imports System.Xml
Imports Renvetro.Xamlish
Imports Renvetro.Data

<Global.System.ComponentModel.DefaultProperty("ItemXml")>
Public Class GetDataItem
    Implements Renvetro.Xamlish.IMarkupExtension

    Public ItemXml As XmlElement


    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Dim factory As New DataItemFactory
        Return factory.CreateDataItem(ItemXml)

    End Function
End Class
