' A name and value item that XmlSerializer reads and writes under a Setting root element.
Imports System.Xml.Serialization


<XmlRoot("Setting")> _
Public Class SettingItem

    Inherits NameValueItem

    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal Name As String, ByVal Value As Object)
        MyBase.New(Name, Value)
    End Sub

    Public Overrides Function ToString() As String
        Return MyBase.ToString

    End Function


End Class
