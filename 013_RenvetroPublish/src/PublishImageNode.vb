' Publish node that adds an image, held as a BlobItem and serialized as "Image". PublishChartNode
' extends it.
Imports System.Xml.Serialization
Imports Renvetro.Data
Imports Renvetro.Data.Styles
<XmlRoot("PublishImageNode")> _
Public Class PublishImageNode
    Inherits PublishNode
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal id As String, ByVal title As String, ByVal dataItemTypeName As String)
        MyBase.New(id, title, dataItemTypeName)
    End Sub

    ''' <summary>
    ''' Nothing until assigned, so readers must allow for a node with no image.
    ''' </summary>
    Private _image As BlobItem

    <XmlElement("Image")> _
    Public Property Image() As BlobItem
        Get
            Return _image
        End Get
        Set(ByVal value As BlobItem)
            _image = value
        End Set
    End Property
End Class
