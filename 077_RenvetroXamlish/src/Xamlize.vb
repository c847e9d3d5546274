' Markup extension that applies its Xaml element's attributes and children onto Source through a
' XamlishReader and returns the result.
Imports System.Xml
Public Class Xamlize
    Implements IMarkupExtension
    Public Source As Object
    Public Xaml As XmlElement
    Public Function ProvideValue() As Object Implements IMarkupExtension.ProvideValue
        Dim xr As New XamlishReader(New ExistingInstanceActivator(Source))
        Return xr.Deserialize(New XmlNodeReader(Xaml))
    End Function
End Class
