' Builds a report outline with one root section taken from fields the caller assigns. SectionItem
' becomes the root node. Its children come from an OutlineFactory fed by the relationship XML and
' the "PlanSettings" setting group. Both SectionItem and RelationshipXml must be set before
' GetOutline runs. Each call overwrites the shared SectionItem's Title and DataGroup.
Imports System
Imports System.Xml

Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data.Sections
Imports Renvetro.Document
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Reports

Public Class CustomReport
    Implements Renvetro.Reports.IReport
    ''' <summary>
    ''' Parsed by FenbeTixFactoryXML into the relation node collection that is handed to the
    ''' OutlineFactory on every GetOutline call.
    ''' </summary>
    Public RelationshipXml As XmlElement

    Public SectionItem As SectionItem

    Private _Name As String
    Private _Description As String

    Public Function GetOutline(ByVal Document As Document.IDocument) As Renvetro.Data.IOutlineNodeCollection Implements Renvetro.Reports.IReport.GetOutline
       
        Dim Factory As OutlineFactory(Of OutlineNode)
        Dim node As OutlineNode
        Dim outlineNodes As New OutlineNodeCollection(Of OutlineNode)
        Dim DataFactory As New FenbeTixFactoryXML(Document.ContentModel)
        Dim RelationshipFactory As IRelationNodeCollection = DataFactory.GetRelationNodeCollection(Me.RelationshipXml)
        Factory = New OutlineFactory(Of OutlineNode)(Document.ContentModel, RelationshipFactory, Document.ContentModel.Data.SettingGroups("PlanSettings"))

        ' The report's name is written into the shared item, so a rename shows up as the root
        ' title on the next call.
        Me.SectionItem.Title = _Name
        Me.SectionItem.DataGroup = Document.ContentModel.Data.DataGroups("Sections").GetDataGroupEnum
        node = outlineNodes.Add(SectionItem)
        node.CachedDataItem = SectionItem

        ' Each child the factory creates is pointed back at the root, so navigation upward from a
        ' child reaches this section.
        node.Nodes = Factory.CreateNodeCollection()
        For Each n As IOutlineNode In node.Nodes
            n.Parent = node
        Next

        ' Callers get the OutlineNodes produced by FilterOutlineNodes from the root-and-children
        ' collection, not the unfiltered collection.
        Return (New FilterOutlineNodes(outlineNodes)).OutlineNodes


    End Function

    Public Property Name() As String Implements Renvetro.Reports.IReport.Name
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Property Description() As String Implements Renvetro.Reports.IReport.Description
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    Public Property Key() As String Implements Renvetro.Reports.IReport.Key

    Private _Enabled As Boolean = True
    Public Property Enabled() As Boolean Implements Renvetro.Reports.IReport.Enabled
        Get
            Return _Enabled
        End Get
        Set(ByVal Value As Boolean)
            _Enabled = Value
        End Set
    End Property


End Class
