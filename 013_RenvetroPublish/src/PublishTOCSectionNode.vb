' Table-of-contents section node; it inherits head, children and include flags from
' PublishSectionNode and adds nothing.
Imports System.Xml.Serialization

<XmlRoot("PublishTOCSectionNode")> Public Class PublishTOCSectionNode : Inherits PublishSectionNode

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal id As String, ByVal title As String, ByVal dataItemTypeName As String)
        MyBase.New(id, title, dataItemTypeName)
    End Sub

End Class
