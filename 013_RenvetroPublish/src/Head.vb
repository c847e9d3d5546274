' Defines the heading block that XML serialization writes as the "Head" element of a published
' document. It holds the title, page setup, header and footer, numbering, table view, the title
' switch and the style list. PublishDocument owns one instance and resolves node style IDs against
' its Styles collection. Each property is a plain pass-through to its field, so the values only
' matter to the code that reads them.
Imports System.Xml.Serialization
Imports Renvetro.Data.Sections
Imports Renvetro.Data.Styles

<XmlRoot("Head")> _
Public Class Head
    Private _title As String
    ''' <summary>
    ''' Styles and PageSetup start as empty objects, so callers can add to them without a null
    ''' check. Header, Footer and Numbering start as Nothing until they are assigned or
    ''' deserialized.
    ''' </summary>
    Private _styles As StyleCollection = New StyleCollection
    Private _pageSetup As PageSetup = New PageSetup
    Private _header As HeaderFooterItem
    Private _footer As HeaderFooterItem
    Private _numbering As ItemNumbering
    ''' <summary>
    ''' A new head defaults to the PlanBody table view and has titles turned on.
    ''' </summary>
    Private _tableView As PublishTableView = PublishTableView.PlanBody
    Private _includeTitles As Boolean = True

    <XmlElement("Title")> _
    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property
    <XmlElement("TableView")> _
    Public Property TableView() As PublishTableView
        Get
            Return _tableView
        End Get
        Set(ByVal value As PublishTableView)
            _tableView = value
        End Set
    End Property

    <XmlElement("PageSetup")> _
    Public Property PageSetup() As PageSetup
        Get
            Return _pageSetup
        End Get
        Set(ByVal value As PageSetup)
            _pageSetup = value
        End Set
    End Property

    <XmlElement("Header")> _
    Public Property Header() As HeaderFooterItem
        Get
            Return _header
        End Get
        Set(ByVal value As HeaderFooterItem)
            _header = value
        End Set
    End Property

    <XmlElement("Footer")> _
    Public Property Footer() As HeaderFooterItem
        Get
            Return _footer
        End Get
        Set(ByVal value As HeaderFooterItem)
            _footer = value
        End Set
    End Property

    <XmlElement("Numbering")> _
    Public Property Numbering() As ItemNumbering
        Get
            Return _numbering
        End Get
        Set(ByVal value As ItemNumbering)
            _numbering = value
        End Set
    End Property
    ''' <summary>
    ''' Written as a "Styles" wrapper element holding one "StyleItem" element for each style.
    ''' </summary>
    <XmlArray("Styles")> _
    <XmlArrayItem(GetType(StyleItem), ElementName:="StyleItem")> _
    Public Property Styles() As StyleCollection
        Get
            Return _styles
        End Get
        Set(ByVal value As StyleCollection)
            _styles = value
        End Set
    End Property

    <XmlElement("IncludeTitles")> _
    Public Property IncludeTitles() As Boolean
        Get
            Return _includeTitles
        End Get
        Set(ByVal value As Boolean)
            _includeTitles = value
        End Set
    End Property
End Class
