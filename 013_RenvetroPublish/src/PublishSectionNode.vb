' Section node with its own head, a child collection and a set of include flags. It answers style
' requests from its direct children out of its own Head.Styles, so each nested node resolves style
' IDs against its nearest enclosing section. The XmlArrayItem list fixes which child node types
' can be written and read back. DocumentTitle starts as the same placeholder that the visitor
' replaces in the header.
Imports System
Imports System.Xml.Serialization
Imports Renvetro.Data
Imports Renvetro.Data.Styles
Imports Renvetro.Data.Sections


<XmlRoot("PublishSectionNode")> Public Class PublishSectionNode : Inherits PublishNode

    Implements IPublishNodeChildren

    ''' <summary>
    ''' Left unchanged by the visitor unless the document has a non-empty title.
    ''' </summary>
    Public DocumentTitle As String = "My Plan Title"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal id As String, ByVal title As String, ByVal dataItemTypeName As String)
        MyBase.New(id, title, dataItemTypeName)
    End Sub

    'head
    Private _head As New Head
    ''' <summary>
    ''' Supplies the styles that the GetStyle handler below returns to child nodes.
    ''' </summary>
    <XmlElement("Head")> Public Property Head() As Head
        Get
            Return _head
        End Get
        Set(ByVal Value As Head)
            _head = Value
        End Set
    End Property

    'children
    Private WithEvents _nodes As New PublishNodeCollection
    ''' <summary>
    ''' XmlSerializer maps each element name to the listed type. A child of a derived type that is
    ''' not listed here cannot be serialized.
    ''' </summary>
    <XmlArray("Nodes")> _
    <XmlArrayItem(GetType(PublishTOCSectionNode), ElementName:="PublishTOCSectionNode")> _
    <XmlArrayItem(GetType(PublishSectionNode), ElementName:="PublishSectionNode")> _
    <XmlArrayItem(GetType(PublishChartNode), ElementName:="PublishChartNode")> _
    <XmlArrayItem(GetType(PublishTableNode), ElementName:="PublishTableNode")> _
    <XmlArrayItem(GetType(PublishTextNode), ElementName:="PublishTextNode")> _
    <XmlArrayItem(GetType(PublishOrgChartNode), ElementName:="PublishOrgChartNode")> _
    <XmlArrayItem(GetType(PublishImageNode), ElementName:="PublishImageNode")> _
    <XmlArrayItem(GetType(PublishNode), ElementName:="PublishNode")> _
    Public Property Nodes() As PublishNodeCollection Implements IPublishNodeChildren.Nodes
        Get
            Return _nodes
        End Get
        Set(ByVal Value As PublishNodeCollection)
            _nodes = Value
        End Set
    End Property

    ''' <summary>
    ''' Raised through PublishNodeCollection whenever a direct child asks for a style by ID.
    ''' </summary>
    Private Sub _nodes_GetStyle(ByVal Sender As Object, ByVal styleID As String, ByRef style As Styles.StyleItem) Handles _nodes.GetStyle
        style = Head.Styles(styleID)
    End Sub

    ''' <summary>
    ''' Defaults to True, unlike the six Include flags below.
    ''' </summary>
    Private _includeSection As Boolean = True
    Public Property IncludeSection() As Boolean
        Get
            Return _includeSection
        End Get
        Set(ByVal Value As Boolean)
            _includeSection = Value
        End Set
    End Property

    Private _pageBreaking As PublishPageBreaking = PublishPageBreaking.none
    Public Property PageBreaking() As PublishPageBreaking
        Get
            Return _pageBreaking
        End Get
        Set(ByVal Value As PublishPageBreaking)
            _pageBreaking = Value
        End Set
    End Property

    ''' <summary>
    ''' This and the five Include flags below all default to False. They live on the section that
    ''' the visitor passes to the alternate-view factories.
    ''' </summary>
    Private _include2ndYearTables As Boolean = False
    Public Property Include2ndYearTables() As Boolean
        Get
            Return _include2ndYearTables
        End Get
        Set(ByVal Value As Boolean)
            _include2ndYearTables = Value
        End Set
    End Property

    Private _include2ndYearCharts As Boolean = False
    Public Property Include2ndYearCharts() As Boolean
        Get
            Return _include2ndYearCharts
        End Get
        Set(ByVal Value As Boolean)
            _include2ndYearCharts = Value
        End Set
    End Property

    Private _includeActualCharts As Boolean = False
    Public Property IncludeActualCharts() As Boolean
        Get
            Return _includeActualCharts
        End Get
        Set(ByVal Value As Boolean)
            _includeActualCharts = Value
        End Set
    End Property

    Private _includeActualTables As Boolean = False
    Public Property IncludeActualTables() As Boolean
        Get
            Return _includeActualTables
        End Get
        Set(ByVal Value As Boolean)
            _includeActualTables = Value
        End Set
    End Property

    Private _includeVarianceCharts As Boolean = False
    Public Property IncludeVarianceCharts() As Boolean
        Get
            Return _includeVarianceCharts
        End Get
        Set(ByVal Value As Boolean)
            _includeVarianceCharts = Value
        End Set
    End Property

    Private _includeVarianceTables As Boolean = False
    Public Property IncludeVarianceTables() As Boolean
        Get
            Return _includeVarianceTables
        End Get
        Set(ByVal Value As Boolean)
            _includeVarianceTables = Value
        End Set
    End Property

End Class
