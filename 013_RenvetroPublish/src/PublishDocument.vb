' Represents a whole publishable document and its XML form. A Head carries the styles and layout,
' and a PublishNodeCollection carries the content nodes, with product info, title, version and
' watermark text beside them. The serialize and deserialize overloads all go through
' XMLSerializerHelper, built around this instance. When the node collection raises GetStyle, the
' document answers it from Head.Styles, which ties node styling to the head's style list.
Imports System.IO
Imports System.Xml.Serialization
Imports Renvetro.Data
Imports Renvetro.Data.Styles

<XmlRoot("PublishDocument")> _
Public Class PublishDocument
    Implements IPublishNodeChildren

    Private _head As Head = New Head
    ''' <summary>
    ''' WithEvents lets _nodes_GetStyle handle the collection's GetStyle event. Assigning a new
    ''' collection through Nodes moves that handler onto the new collection.
    ''' </summary>
    Private WithEvents _nodes As PublishNodeCollection = New PublishNodeCollection
    Private _version As String = "2.0"
    Private _product As ProductInfo = New ProductInfo
    Private _title As String = "My Plan Title"

    <XmlElement("Product")> _
    Public Property Product() As ProductInfo
        Get
            Return _product
        End Get
        Set(ByVal value As ProductInfo)
            _product = value
        End Set
    End Property

    <XmlElement("Title")> _
    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property

    <XmlElement("Head")> _
    Public Property Head() As Head
        Get
            Return _head
        End Get
        Set(ByVal value As Head)
            _head = value
        End Set
    End Property

    <XmlAttribute("Version")> _
    Public Property Version() As String
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
        End Set
    End Property

    ''' <summary>
    ''' Each concrete node type gets its own element name, which lets the serializer write and read
    ''' the right subtype. A node type missing from this list is not known to the serializer for
    ''' this array.
    ''' </summary>
    <XmlArray("Nodes")> _
    <XmlArrayItem(GetType(PublishNode), ElementName:="PublishNode")> _
    <XmlArrayItem(GetType(PublishImageNode), ElementName:="PublishImageNode")> _
    <XmlArrayItem(GetType(PublishTextNode), ElementName:="PublishTextNode")> _
    <XmlArrayItem(GetType(PublishTableNode), ElementName:="PublishTableNode")> _
    <XmlArrayItem(GetType(PublishOrgChartNode), ElementName:="PublishOrgChartNode")> _
    <XmlArrayItem(GetType(PublishChartNode), ElementName:="PublishChartNode")> _
    <XmlArrayItem(GetType(PublishSectionNode), ElementName:="PublishSectionNode")> _
    <XmlArrayItem(GetType(PublishTOCSectionNode), ElementName:="PublishTOCSectionNode")> _
    Public Property Nodes() As PublishNodeCollection Implements IPublishNodeChildren.Nodes
        Get
            Return _nodes
        End Get
        Set(ByVal value As PublishNodeCollection)
            _nodes = value
        End Set
    End Property
    ''' <summary>
    ''' The string and stream overloads give the same output, differing only in where it is written.
    ''' </summary>
    Public Function Serialize() As String
        Dim xs As XMLSerializerHelper(Of PublishDocument)
        xs = New XMLSerializerHelper(Of PublishDocument)(Me)
        Return xs.Serialize
    End Function
    Public Sub Serialize(ByRef stream As Stream)
        Dim xs As XMLSerializerHelper(Of PublishDocument)
        xs = New XMLSerializerHelper(Of PublishDocument)(Me)
        xs.Serialize(stream)
    End Sub
    ''' <summary>
    ''' Overridable, so a derived document can change how the stream is read. The string and
    ''' XmlElement overloads do not pass through this one.
    ''' </summary>
    Public Overridable Sub Deserialize(ByVal stream As Stream)
        Dim xs As XMLSerializerHelper(Of PublishDocument)
        xs = New XMLSerializerHelper(Of PublishDocument)(Me)
        xs.Deserialize(stream)
    End Sub
    Public Sub Deserialize(ByVal serializedData As String)
        Dim xs As XMLSerializerHelper(Of PublishDocument)
        xs = New XMLSerializerHelper(Of PublishDocument)(Me)
        xs.Deserialize(serializedData)
    End Sub
    Public Sub Deserialize(ByVal xmlElement As System.Xml.XmlElement)
        ' Uses OuterXml, so the element's own tag is part of the text that gets deserialized, not
        ' only its children.
        Deserialize(xmlElement.OuterXml)
    End Sub
    ''' <summary>
    ''' Looks up the requested style ID in the head's styles and writes the result back through the
    ''' ByRef argument to the node that asked.
    ''' </summary>
    Private Sub _nodes_GetStyle(ByVal Sender As Object, ByVal styleID As String, ByRef style As StyleItem) Handles _nodes.GetStyle
        style = Head.Styles(styleID)
    End Sub
    Public Sub SetDefaultFont(ByVal font As StyleFont)
        ' Unwraps the StyleFont to its Font and uses the Font overload.
        SetDefaultFont(font.Font)
    End Sub
    Public Sub SetDefaultFont(ByVal font As Font)
        ' Removes any existing "TopicFont" before adding, so repeated calls replace the entry
        ' rather than adding a second one with the same ID.
        If Me.Head.Styles.Contains("TopicFont") Then
            Me.Head.Styles.Remove("TopicFont")
        End If
        ' Only the name, size, bold and italic are copied from the font. Underline and other font
        ' traits are not kept.
        Dim myStyleItem As StyleItem = New StyleItem("TopicFont", font.Name, font.Size, font.Bold, font.Italic)
        Me.Head.Styles.Add(myStyleItem)
    End Sub

    <XmlRoot("PublishDocument")> _
    Public Class ProductInfo
        ''' <summary>
        ''' Code and Version are written as attributes of the Product element.
        ''' </summary>
        <XmlAttribute("Code")> _
        Public Code As String
        <XmlAttribute("Version")> _
        Public Version As String


    End Class
    ''' <summary>
    ''' Auto-implemented. It is Nothing unless assigned or read from a "WatermarkFooter" element.
    ''' </summary>
    <XmlElement("WatermarkFooter")> _
    Public Property WatermarkFooter As String
End Class
