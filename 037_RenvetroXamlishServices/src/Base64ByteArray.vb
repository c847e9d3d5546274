' Decodes Base64Data into a byte array; malformed text makes Convert throw FormatException.
Imports System.ComponentModel

<DefaultProperty("Base64Data")> Public Class Base64ByteArray : Implements Xamlish.IMarkupExtension
    Public Base64Data As String
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Return Convert.FromBase64String(Base64Data)
    End Function
End Class
