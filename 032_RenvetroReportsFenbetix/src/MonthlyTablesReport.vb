' Assembles a landscape report section from a clone of the plan's Appendix section. Under it, the
' report lists each table in the "Tables" data group whose qualifiers pass and whose definition is
' a classic table with Views set. The document must be an IPlanDocument, because its
' TableDefinitions are needed to check each table. Name serves as both the section title and the
' centred header text.
Imports System

Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data.Sections
Imports Renvetro.Document
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Reports
Imports Renvetro.Tables.Definitions

Public Class MonthlyTablesReport
    Implements Renvetro.Reports.IReport

    Public Function GetOutline(ByVal Document As Document.IDocument) As Renvetro.Data.IOutlineNodeCollection Implements Renvetro.Reports.IReport.GetOutline
        ' CType throws for a document that is not an IPlanDocument instead of returning Nothing.
        Dim PlanDocument As IPlanDocument = CType(Document, IPlanDocument)

        Dim TableDefinitions As TableDefinitions = PlanDocument.TableDefinitions

        Dim SectionItem As SectionItem
        Dim node As OutlineNode
        Dim outlineNodes As New OutlineNodeCollection(Of OutlineNode)


        'We're going to base this on the appendix
        SectionItem = CType(Document.ContentModel.Data.DataGroups("Sections")("Appendix").Clone, SectionItem)


        ' Because the Appendix section was cloned, these edits touch only the copy, and the stored
        ' Appendix keeps its own title, header and layout.
        SectionItem.Title = _Name
        SectionItem.Header = New HeaderFooterItem()
        SectionItem.Header.TextCenter = _Name

        'The thing about the appendix is that it's using the appendix table view, but this is a custom report,...
        SectionItem.PageSetup.PageOrientation = PageSetup.Orientation.Landscape
        ' PlanBody replaces the appendix table view that the clone inherited.
        SectionItem.TableView = PublishTableView.PlanBody
        node = outlineNodes.Add(SectionItem)
        node.CachedDataItem = SectionItem


        For Each Item As TableItem In Document.ContentModel.Data.DataGroups("Tables")
            ' Tables whose qualifiers evaluate false against the expert model's action handler are
            ' skipped before their definition is looked up.
            If Item.Qualifiers.Evaluate(Document.ContentModel.ExpertModel.ActionServicehandler) Then
                Dim TableDefinition As TableDefinition = TableDefinitions(Item.ID)

                ' TryCast yields Nothing for other definition kinds, so only classic definitions
                ' with Views true become child nodes, and every other table is left out.
                Dim ClassicTableDefinition As ClassicTableDefinition = TryCast(TableDefinition, ClassicTableDefinition)
                If ClassicTableDefinition IsNot Nothing AndAlso ClassicTableDefinition.Views Then
                    node.Nodes.Add(Item)
                End If
            End If
        Next


        ' Unlike CustomReport, this report returns its collection without passing it through
        ' FilterOutlineNodes.
        Return outlineNodes
    End Function


    ''' <summary>
    ''' This default name is used as the section title and header text unless a caller sets Name
    ''' before GetOutline.
    ''' </summary>
    Private _Name As String = "Monthly Tables"
    Private _Description As String = "Includes all tables in your plan that have monthly views"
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
