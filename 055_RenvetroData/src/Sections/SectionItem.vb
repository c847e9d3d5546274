' Holds the publishing settings for one section of a plan: page setup, header and footer,
' numbering, heading and table fonts, table view and style, a style collection and a set of
' include flags. XmlRoot, XmlElement and XmlArray attributes shape how these settings are written
' to and read from XML. Nested setting objects live in WithEvents fields, and their
' PropertyChanged events are passed on through the inherited OnPropertyChanged(sender, e).
' Listeners on the section therefore also hear changes made inside a header, font or page setup.
' Most property setters also raise PropertyChanged under their own name, but Styles and the flags
' in the regions after Methods do not.
Option Strict On
Option Explicit On 

Imports Renvetro.Data.Styles
Imports Renvetro.Data.Sections
Imports System
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace Sections

    <XmlRoot("SectionItem")> _
    Public Class SectionItem

        Inherits PlanItem

#Region "Fields"

        ''' <summary>
        ''' Because the field is WithEvents, assigning a new PageSetup through the property unhooks
        ''' the old object and hooks the new one. Only the current object's changes reach
        ''' _pageSetup_PropertyChanged. Assigning Nothing simply leaves nothing to forward.
        ''' </summary>
        Dim WithEvents _pageSetup As Renvetro.Data.Sections.PageSetup

        ''' <summary>
        ''' Header, footer and numbering are hooked the same way, each through its own handler in
        ''' the Methods region.
        ''' </summary>
        Dim WithEvents _footer As HeaderFooterItem
        Dim WithEvents _header As HeaderFooterItem
        Dim WithEvents _numbering As ItemNumbering

        Dim _tableView As PublishTableView = PublishTableView.PlanBody
        Dim _tableDefaultStyle As PublishTableDefaultStyle = PublishTableDefaultStyle.Classic1
        ''' <summary>
        ''' The size is passed as the string "8", matching the string size argument the constructor
        ''' uses for the other fonts. This font is not WithEvents, so edits made inside it are not
        ''' forwarded.
        ''' </summary>
        Dim _tableDefaultFont As StyleFont = New StyleFont("Arial", "8", False, False)
        ''' <summary>
        ''' Starts as an empty collection rather than Nothing, so callers can add styles straight
        ''' away.
        ''' </summary>
        Dim _styles As StyleCollection = New StyleCollection
        Dim _includeSection As Boolean = True

        ''' <summary>
        ''' With no initializer, this starts at the enum member whose underlying value is 0 until it
        ''' is set or deserialized.
        ''' </summary>
        Dim _pageBreaking As PublishPageBreaking

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Creates a new instance of <see cref="SectionItem">SectionItem</see>.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' The constructor assigns through the properties rather than the fields, so the
            ' WithEvents hooks are in place for each new object and each assignment raises
            ' PropertyChanged. Field initializers such as _tableDefaultFont and _headingsFont have
            ' already run by this point.
            PageSetup = New Renvetro.Data.Sections.PageSetup

            ' Header must be assigned before Header.Font is set on the next line, because the font
            ' is set on the object just created. A font change made there is forwarded, since
            ' _header is already hooked.
            Header = New HeaderFooterItem("", "My Plan Title", "")
            ' CStr(14) gives "14", keeping the same string form of size used by the field
            ' initializers.
            Header.Font = New StyleFont("Arial", CStr(14), False, False)
            Footer = New HeaderFooterItem("", "", "Page [PAGE#]")
            Footer.Font = New StyleFont("Arial", CStr(10), False, False)

            ' Sets the Status inherited from PlanItem.
            Status = PlanItemStatus.NotApplicable
            Numbering = New ItemNumbering
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Gets or sets the page setup properties of the container.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlElement("PageSetup")>
        Public Property PageSetup() As Renvetro.Data.Sections.PageSetup
            Get
                Return _pageSetup
            End Get
            Set(ByVal Value As Renvetro.Data.Sections.PageSetup)
                _pageSetup = Value
                ' The field is stored before the notification is raised, so a handler that reads
                ' PageSetup sees the new value. Every notifying setter here follows this order.
                OnPropertyChanged("PageSetup")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the result that occurs immediately before the container starts printing.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlElement("PageBreaking")>
        Public Property PageBreaking() As Renvetro.Data.Sections.PublishPageBreaking
            Get
                Return _pageBreaking
            End Get
            Set(ByVal Value As Renvetro.Data.Sections.PublishPageBreaking)
                _pageBreaking = Value
                ' Raised even when the new value equals the old one; no setter in this class
                ' compares values before notifying.
                OnPropertyChanged("PageBreaking")
            End Set
        End Property

        ''' <summary>
        ''' Get or set the header that is published for the container.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlElement("Header")>
        Public Property Header() As HeaderFooterItem
            Get
                Return _header
            End Get
            Set(ByVal Value As HeaderFooterItem)
                _header = Value
                ' Only the replacement of the whole header is reported under "Header". Edits
                ' inside the header arrive through _header_PropertyChanged with the header's own
                ' property name.
                OnPropertyChanged("Header")
            End Set
        End Property

        ''' <summary>
        ''' Get or set the footer that is published for the container.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlElement("Footer")>
        Public Property Footer() As HeaderFooterItem
            Get
                Return _footer
            End Get
            Set(ByVal Value As HeaderFooterItem)
                _footer = Value
                OnPropertyChanged("Footer")
            End Set
        End Property

        ''' <summary>
        ''' Get or set a value that indicates if the section data should actually be printed when the plan is published.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlElement("IncludeSection")>
        Public Property IncludeSection() As Boolean
            Get
                Return _includeSection
            End Get
            Set(ByVal Value As Boolean)
                _includeSection = Value
                ' Unlike the other include flags further down, this one raises PropertyChanged.
                OnPropertyChanged("IncludeSection")
            End Set
        End Property

        ''' <summary>
        ''' Get or set the container's numbering settings.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlElement("Numbering")>
        Public Property Numbering() As ItemNumbering
            Get
                Return _numbering
            End Get
            Set(ByVal Value As ItemNumbering)
                _numbering = Value
                OnPropertyChanged("Numbering")
            End Set
        End Property

        ''' <summary>
        ''' This field is declared among the properties, but it is still initialized before the
        ''' constructor body runs. Being WithEvents, edits inside the font are forwarded by
        ''' _headingsFont_PropertyChanged.
        ''' </summary>
        Dim WithEvents _headingsFont As StyleFont = New StyleFont("Arial", "12", False, False)

        ''' <summary>
        ''' Gets or sets the font to be used for the container's title(s).
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlElement("HeadingsFont")>
        Public Property HeadingsFont() As StyleFont
            Get
                Return _headingsFont
            End Get
            Set(ByVal Value As StyleFont)
                _headingsFont = Value
                OnPropertyChanged("HeadingsFont")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the font to be used for sub-titles of the container and tables.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlElement("SubHeadingsFont")>
        Public Property SubHeadingsFont() As StyleFont
            Get
                Return _subHeadingsFont
            End Get
            Set(ByVal Value As StyleFont)
                _subHeadingsFont = Value
                OnPropertyChanged("SubHeadingsFont")
            End Set
        End Property

        ''' <summary>
        ''' Has the same default as the headings font but is a separate instance, so changing one
        ''' font object leaves the other unchanged.
        ''' </summary>
        Dim WithEvents _subHeadingsFont As StyleFont = New StyleFont("Arial", "12", False, False)

        ''' <summary>
        ''' Gets or sets which view should be used to display the container's tables.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlElement("TableView")>
        Public Property TableView() As PublishTableView
            Get
                Return _tableView
            End Get
            Set(ByVal Value As PublishTableView)
                _tableView = Value
                ' TableView defaults to PlanBody and TableDefaultStyle to Classic1 through their
                ' field initializers.
                OnPropertyChanged("TableView")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the default style that should be applied to all tables.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlElement("TableDefaultStyle")>
        Public Property TableDefaultStyle() As PublishTableDefaultStyle
            Get
                Return _tableDefaultStyle
            End Get
            Set(ByVal Value As PublishTableDefaultStyle)
                _tableDefaultStyle = Value
                OnPropertyChanged("TableDefaultStyle")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the default font that should be applied to all tables.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlElement("TableDefaultFont")>
        Public Property TableDefaultFont() As StyleFont
            Get
                Return _tableDefaultFont
            End Get
            Set(ByVal Value As StyleFont)
                _tableDefaultFont = Value
                OnPropertyChanged("TableDefaultFont")
            End Set
        End Property

        ''' <summary>
        ''' Gets a collections of special styles.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlArray("Styles")> _
        <XmlArrayItem(GetType(StyleItem), ElementName:="StyleItem")> _
        Public Property Styles() As StyleCollection
            Get
                ' The collection is not hooked for events, so adding, removing or editing styles
                ' raises nothing on the section.
                Return _styles
            End Get
            Set(ByVal value As StyleCollection)
                ' Replacing the collection raises no PropertyChanged, unlike the neighbouring
                ' setters.
                _styles = value
            End Set
        End Property
#End Region

#Region "Methods"

        ''' <summary>
        ''' Each handler passes the original sender and arguments through unchanged. A listener
        ''' therefore sees the inner object as sender and its property name, for example a font's
        ''' property rather than "HeadingsFont".
        ''' </summary>
        Private Sub _pageSetup_PropertyChanged(ByVal sender As Object, _
          ByVal e As PropertyChangedEventArgs) Handles _pageSetup.PropertyChanged
            OnPropertyChanged(sender, e)
        End Sub

        Private Sub _footer_PropertyChanged(ByVal sender As Object, _
          ByVal e As PropertyChangedEventArgs) Handles _footer.PropertyChanged
            OnPropertyChanged(sender, e)
        End Sub

        Private Sub _header_PropertyChanged(ByVal sender As Object, _
          ByVal e As PropertyChangedEventArgs) Handles _header.PropertyChanged
            OnPropertyChanged(sender, e)
        End Sub

        Private Sub _numbering_PropertyChanged(ByVal sender As Object, _
          ByVal e As PropertyChangedEventArgs) Handles _numbering.PropertyChanged
            OnPropertyChanged(sender, e)
        End Sub

        Private Sub _headingsFont_PropertyChanged(ByVal sender As Object, _
          ByVal e As PropertyChangedEventArgs) Handles _headingsFont.PropertyChanged
            OnPropertyChanged(sender, e)
        End Sub

        Private Sub _subHeadingsFont_PropertyChanged(ByVal sender As Object, _
          ByVal e As PropertyChangedEventArgs) Handles _subHeadingsFont.PropertyChanged
            OnPropertyChanged(sender, e)
        End Sub

#End Region

#Region "IncludeTables"
        ''' <summary>
        ''' The flags from here to the end of the class store their value without raising
        ''' PropertyChanged, so a listener is not told when one of them changes. Tables and charts
        ''' default to True.
        ''' </summary>
        Dim _includeTables As Boolean = True
        <XmlElement("IncludeTables")> _
        Public Property IncludeTables() As Boolean
            Get
                Return _includeTables
            End Get
            Set(ByVal value As Boolean)
                _includeTables = value
            End Set
        End Property
#End Region

#Region "IncludeCharts"
        Dim _includeCharts As Boolean = True
        <XmlElement("IncludeCharts")> _
        Public Property IncludeCharts() As Boolean
            Get
                Return _includeCharts
            End Get
            Set(ByVal value As Boolean)
                _includeCharts = value
            End Set
        End Property
#End Region

#Region "Include2ndYearCharts"
        ''' <summary>
        ''' The second-year, actual and variance flags all default to False, so those tables and
        ''' charts are left out until turned on.
        ''' </summary>
        Dim _include2ndYearCharts As Boolean = False
        <XmlElement("Include2ndYearCharts")> _
        Public Property Include2ndYearCharts() As Boolean
            Get
                Return _include2ndYearCharts
            End Get
            Set(ByVal value As Boolean)
                _include2ndYearCharts = value
            End Set
        End Property
#End Region

#Region "Include2ndYearTables"
        Dim _include2ndYearTables As Boolean = False
        <XmlElement("Include2ndYearTables")> _
        Public Property Include2ndYearTables() As Boolean
            Get
                Return _include2ndYearTables
            End Get
            Set(ByVal value As Boolean)
                _include2ndYearTables = value
            End Set
        End Property
#End Region

#Region "IncludeActualCharts"
        Dim _includeActualCharts As Boolean = False
        <XmlElement("IncludeActualCharts")> _
        Public Property IncludeActualCharts() As Boolean
            Get
                Return _includeActualCharts
            End Get
            Set(ByVal value As Boolean)
                _includeActualCharts = value
            End Set
        End Property
#End Region

#Region "IncludeActualTables"
        Dim _includeActualTables As Boolean = False
        <XmlElement("IncludeActualTables")> _
        Public Property IncludeActualTables() As Boolean
            Get
                Return _includeActualTables
            End Get
            Set(ByVal value As Boolean)
                _includeActualTables = value
            End Set
        End Property
#End Region

#Region "IncludeVarianceCharts"
        Dim _includeVarianceCharts As Boolean = False
        <XmlElement("IncludeVarianceCharts")> _
        Public Property IncludeVarianceCharts() As Boolean
            Get
                Return _includeVarianceCharts
            End Get
            Set(ByVal value As Boolean)
                _includeVarianceCharts = value
            End Set
        End Property
#End Region

#Region "IncludeVarianceTables"
        Dim _includeVarianceTables As Boolean = False
        <XmlElement("IncludeVarianceTables")> _
        Public Property IncludeVarianceTables() As Boolean
            Get
                Return _includeVarianceTables
            End Get
            Set(ByVal value As Boolean)
                _includeVarianceTables = value
            End Set
        End Property
#End Region

    End Class

End Namespace
