' Base publish node, layered on DataItem, holding the serializable content of one document entry.
' It stores a title, item type name, text, style ID and serialized data item. Styles are not
' stored on the node. GetStyleObject raises GetStyle, and whoever handles it supplies the
' StyleItem. RefItem keeps a runtime link that is never serialized.
Imports System.Xml.Serialization
Imports Renvetro.Data
Imports Renvetro.Data.Styles

<XmlRoot("PublishNode")> _
Public Class PublishNode
    Inherits DataItem
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Calls the parameterless base constructor, then sets ID, which comes from DataItem, along
    ''' with the title and type name.
    ''' </summary>
    Public Sub New(ByVal id As String, ByVal title As String, ByVal dataItemTypeName As String)
        MyBase.New()
        Me.ID = id
        Me.Title = title
        Me.DataItemType = dataItemTypeName
    End Sub
    ''' <summary>
    ''' The style is passed ByRef so that a handler can replace the object that GetStyleObject
    ''' returns.
    ''' </summary>
    Public Event GetStyle(ByVal Sender As Object, ByVal styleID As String, ByRef style As StyleItem)
    Private _styleID As String
    Private _serializedDataItem As String
    Private _title As String
    Private _refItem As Object
    Private _dataItemType As String
    Private _text As String

    <XmlElement("Title")> _
    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property
    <XmlElement("DataItemType")> _
    Public Property DataItemType() As String
        Get
            Return _dataItemType
        End Get
        Set(ByVal value As String)
            _dataItemType = value
        End Set
    End Property
    <XmlElement("Text")> _
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property
    <XmlElement("StyleID")> _
    Public Property StyleID() As String
        Get
            Return _styleID
        End Get
        Set(ByVal value As String)
            _styleID = value
        End Set
    End Property
    <XmlElement("SerializedDataItem")> _
    Public Property SerializedDataItem() As String
        Get
            Return _serializedDataItem
        End Get
        Set(ByVal value As String)
            _serializedDataItem = value
        End Set
    End Property
    ''' <summary>
    ''' Starts from a new default StyleItem and raises GetStyle with this node's StyleID. If no
    ''' handler is attached, the caller gets that blank default. Otherwise it gets whatever the
    ''' handler assigned, which may be Nothing.
    ''' </summary>
    Public Function GetStyleObject() As StyleItem
        Dim s As New StyleItem
        RaiseEvent GetStyle(Me, StyleID, s)
        Return s
    End Function
    ''' <summary>
    ''' Excluded from XML, so it is Nothing again after a round trip and has to be restored by code.
    ''' </summary>
    <XmlIgnore()> _
    Public Property RefItem() As Object
        Get
            Return _refItem
        End Get
        Set(ByVal value As Object)
            _refItem = value
        End Set
    End Property
    ''' <summary>
    ''' IsChapter and PageBreak have no XmlElement attribute, but as public read/write properties
    ''' they are still serialized under their property names.
    ''' </summary>
    Private _isChapter As Boolean = False
    Public Property IsChapter() As Boolean
        Get
            Return _isChapter
        End Get
        Set(ByVal value As Boolean)
            _isChapter = value
        End Set
    End Property
    Private _pageBreak As Boolean = False
    Public Property PageBreak() As Boolean
        Get
            Return _pageBreak
        End Get
        Set(ByVal value As Boolean)
            _pageBreak = value
        End Set
    End Property
End Class
