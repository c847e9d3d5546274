' Image node serialized under the XML root PublishOrgChartNode; both constructors just forward to
' PublishImageNode.
Imports System.Xml.Serialization

<XmlRoot("PublishOrgChartNode")> Public Class PublishOrgChartNode : Inherits PublishImageNode

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal id As String, ByVal title As String, ByVal dataItemTypeName As String)
        MyBase.New(id, title, dataItemTypeName)
    End Sub

End Class
