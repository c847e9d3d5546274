' Text node that can carry embedded images and nested child nodes. Because it implements
' IPublishNodeChildren, the visitor can place children under it, and SelectNode and
' NumberOfNodesInBranch recurse into it.
Imports System
Imports System.Xml.Serialization
Imports Renvetro.Data

<XmlRoot("PublishTextNode")> Public Class PublishTextNode : Inherits PublishNode : Implements IPublishNodeChildren

    Public Sub New()
        MyBase.new()
    End Sub
    Public Sub New(ByVal id As String, ByVal title As String, ByVal dataItemTypeName As String)
        MyBase.New(id, title, dataItemTypeName)
    End Sub

    ''' <summary>
    ''' Has no initializer, so it stays Nothing until it is assigned or deserialized.
    ''' </summary>
    Private _embeddedImages As BlobItemCollection
    <XmlArray("EmbeddedImages")> _
    <XmlArrayItem(GetType(BlobItem), ElementName:="Image")> _
    Public Property EmbeddedImages() As BlobItemCollection
        Get
            Return _embeddedImages
        End Get
        Set(ByVal Value As BlobItemCollection)
            _embeddedImages = Value
        End Set
    End Property

    Private WithEvents _nodes As New PublishNodeCollection
    ''' <summary>
    ''' The list includes both section types, so a text node can contain sections and still
    ''' round-trip through XML. A subtype not listed here fails to serialize.
    ''' </summary>
    <XmlArray("Nodes")> _
    <XmlArrayItem(GetType(PublishTextNode), ElementName:="PublishTextNode")> _
    <XmlArrayItem(GetType(PublishTableNode), ElementName:="PublishTableNode")> _
    <XmlArrayItem(GetType(PublishChartNode), ElementName:="PublishChartNode")> _
    <XmlArrayItem(GetType(PublishOrgChartNode), ElementName:="PublishOrgChartNode")> _
    <XmlArrayItem(GetType(PublishImageNode), ElementName:="PublishImageNode")> _
    <XmlArrayItem(GetType(PublishSectionNode), ElementName:="PublishSectionNode")> _
    <XmlArrayItem(GetType(PublishTOCSectionNode), ElementName:="PublishTOCSectionNode")> _
    <XmlArrayItem(GetType(PublishNode), ElementName:="PublishNode")> _
    Public Property Nodes() As PublishNodeCollection Implements IPublishNodeChildren.Nodes
        Get
            Return _nodes
        End Get
        Set(ByVal Value As PublishNodeCollection)
            _nodes = Value
        End Set
    End Property

End Class
