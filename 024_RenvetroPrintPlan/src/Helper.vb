' Turns a plan document's outline into a publish document by walking it with a
' PublishDocumentVisitor configured from the document's setting groups. GetPublishXml registers
' every node factory on its own visitor, visits the outline and reparses the serialized result as
' an XmlDocument. GetPublishDocumentVisitor first gathers the data group IDs found in the outline
' through the recursive AcquireAllTypes. It creates table, chart and org-chart renderers only for
' IDs it finds and leaves the others Nothing. GetPublishDocument takes that visitor, visits either
' the outline as given or a copy built from its checked nodes, and returns the filled document.
Imports System.Xml
Imports Renvetro.Core.Publish
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Charts
Imports Renvetro.Charts.CFX.Windows.Forms
Imports Renvetro.Charts.Definitions
Imports Renvetro.Publish
Imports Renvetro.Tables
Imports Renvetro.Tables.Definitions
Imports Renvetro.Tables.SSGear
Imports Renvetro.TreeCharts
Imports Renvetro.TreeCharts.Windows.Forms

Public Class Helper

    ''' <summary>
    ''' Builds every renderer whatever the outline holds, then returns the visited document as XML.
    ''' Second-year detail needs AnnualDetail true and Premier true or absent. Unlike
    ''' GetPublishDocumentVisitor, no watermark is set here.
    ''' </summary>
    Public Shared Function GetPublishXml(ByVal Document As IPlanDocument, Optional ByVal SelectedOutline As IOutlineNodeCollection = Nothing) As XmlDocument

        ' A missing outline falls back to the document's current outline, so callers may pass only
        ' the document.
        If SelectedOutline Is Nothing Then SelectedOutline = Document.CurrentOutline

        ' One factory object supplies every node factory registered below; each is handed the
        ' renderer, definitions or settings it draws on.
        Dim Factory As New Renvetro.Core.Publish.PublishNodeFactoryFactory()

        Dim SpreadsheetModel As Tables.ISpreadsheetModel = Document.SpreadsheetModel
        Dim ChartDefinitions As ChartDefinitions = Document.ChartDefinitions
        Dim TableDefinitions As TableDefinitions = Document.TableDefinitions

        Dim Chart As IPublishChart = New Renvetro.Charts.CFX.Windows.Forms.ChartEditor()
        ' No metafile can be written here: charts are published as PNG pictures.
        Chart.ImageFormat = Drawing.Imaging.ImageFormat.Png
        Dim Table As IPublishTable = New Renvetro.Tables.SSGear.PublishTable()
        Dim TreeChart As IPublishTreeChart = New DisplayTreeChart()

        ' Setting groups are looked up by fixed key, and the wrappers pass chart and org-chart
        ' options to their node factories.
        Dim ChartSettingsWrapper As New Data.Fenbetix.ChartSettingsWrapper(Document.ContentModel.Data.SettingGroups.Item("ChartSettings"))
        Dim OrgChartSettings As New OrgChartSettingsWrapper(Document.ContentModel.Data.SettingGroups.Item("OrgChartSettings"))
        Dim PublishDocumentVisitor As New PublishDocumentVisitor()

        With PublishDocumentVisitor
            ' OrElse short-circuits, so Value is never read on a missing Premier. For example,
            ' Premier absent with AnnualDetail True gives True, while Premier False gives False
            ' whatever AnnualDetail holds.
            .Allow2ndYear = ((Document.ContentModel.Data.SettingGroups.Item("PlanSettings").Item("Premier") Is Nothing OrElse Document.ContentModel.Data.SettingGroups.Item("PlanSettings").Item("Premier").Value) AndAlso Document.ContentModel.Data.SettingGroups.Item("PlanSettings").Item("AnnualDetail").Value)
            .Document.Title = Document.ContentModel.Data.SettingGroups.Item("PlanSettings").Item("Title").Value

            Dim TopicSettingsWrapper As New TopicSettingsWrapper(Document.ContentModel.Data.SettingGroups.Item("TopicSettings"))

            ' Title and default font are set on the visitor's document before the outline is
            ' visited below.
            .Document.SetDefaultFont(TopicSettingsWrapper.DefaultFont)

            With .PublishNodeFactories
                .Add(Factory.CreatePublishTextNodeFactory)
                ' The table and chart factories receive the same spreadsheet model, so both read
                ' from one source of cell data.
                .Add(Factory.CreatePublishTableNodeFactory(SpreadsheetModel, TableDefinitions, Table))
                .Add(Factory.CreatePublishOrgChartNodeFactory(TreeChart, OrgChartSettings))
                .Add(Factory.CreatePublishChartNodeFactory(SpreadsheetModel, ChartDefinitions, Chart, ChartSettingsWrapper))
                .Add(Factory.CreatePublishSectionNodeFactory())
            End With

            With .Document
                .Product.Code = "BPP"
                .Product.Version = "11.0"
            End With

        End With

        ' Accept walks the outline and hands its nodes to the visitor, which fills
        ' PublishDocumentVisitor.Document through the registered factories.
        SelectedOutline.Accept(PublishDocumentVisitor)

        Dim LoadXml As String = PublishDocumentVisitor.Document.Serialize

        Dim PublishXml As New XmlDocument()
        ' The serialized string is parsed back into a DOM, and LoadXml throws XmlException if that
        ' text is not well-formed XML.
        PublishXml.LoadXml(LoadXml)

        Return PublishXml

    End Function

    ''' <summary>
    ''' The visitor is built from the outline as passed, so its renderers match the data types in
    ''' that outline.
    ''' </summary>
    Public Shared Function GetPublishDocument(ByVal Document As Renvetro.Document.Fenbetix.IPlanDocument, Optional ByVal SelectedOutline As IOutlineNodeCollection = Nothing) As Publish.PublishDocument

        If SelectedOutline Is Nothing Then SelectedOutline = Document.CurrentOutline

        'Run through every node within the outline and trace down alerting types
        'Then build Publish document with selected visitor

        Dim PublushDocumentVisitor = GetPublishDocumentVisitor(Document, SelectedOutline)

        Dim CheckedOutline As IOutlineNodeCollection

        ' An outline already typed as OutlineNodeCollection(Of OutlineNode) is visited as is. Any
        ' other implementation is first fully checked, which changes the caller's check state, and
        ' then copied from its checked nodes.
        If TypeOf SelectedOutline Is OutlineNodeCollection(Of OutlineNode) Then
            CheckedOutline = SelectedOutline
        Else

            SelectedOutline.CheckAll()

            CheckedOutline = SelectedOutline.CreateOutlineFromCheckedNodes

        End If

        ' Visiting fills the visitor's Document, which is the value returned.
        CheckedOutline.Accept(PublushDocumentVisitor)

        Return PublushDocumentVisitor.Document


    End Function

    ''' <summary>
    ''' Depth-first walk that adds each node's DataGroup.ID the first time it is seen; Contains
    ''' skips duplicates, and an empty collection adds nothing. For example, a Tables node with a
    ''' Charts child, followed by another Tables node, gives Tables, Charts.
    ''' </summary>
    Private Shared Sub AcquireAllTypes(ByVal Nodes As IOutlineNodeCollection, ByVal AllTypes As List(Of String))

        For Each OutlineNode As IOutlineNode In Nodes
            Dim DataGroup = OutlineNode.DataGroup
            If Not AllTypes.Contains(DataGroup.ID) Then AllTypes.Add(DataGroup.ID)
            AcquireAllTypes(OutlineNode.Nodes, AllTypes)
        Next

    End Sub

    ''' <summary>
    ''' Returns a configured visitor without visiting, so the caller runs Accept itself.
    ''' ApplyOutlineNumbers is called on the given outline before any renderer is chosen.
    ''' </summary>
    Public Shared Function GetPublishDocumentVisitor(ByVal Document As Renvetro.Document.Fenbetix.IPlanDocument, Optional ByVal SelectedOutline As IOutlineNodeCollection = Nothing) As PublishDocumentVisitor

        If SelectedOutline Is Nothing Then SelectedOutline = Document.CurrentOutline

        Dim AllTypes As New List(Of String)

        AcquireAllTypes(SelectedOutline, AllTypes)

        SelectedOutline.ApplyOutlineNumbers()

        Dim SpreadsheetModel As ISpreadsheetModel = Document.SpreadsheetModel

        ' Each renderer and definition set stays Nothing unless its data group ID appears in the
        ' outline, and the visitor factory then receives Nothing for it.
        Dim TableDefinitions As Tables.Definitions.TableDefinitions = Nothing
        Dim Table As IPublishTable = Nothing
        Dim ColorChart As IPublishChart = Nothing
        Dim ChartDefinitions As Charts.Definitions.ChartDefinitions = Nothing
        Dim ChartSettingsWrapper As Data.Fenbetix.ChartSettingsWrapper = Nothing
        Dim OrgChartSettings As Data.Fenbetix.OrgChartSettingsWrapper = Nothing
        Dim TreeChart As IPublishTreeChart = Nothing

        ' Only the exact IDs Tables, Charts and OrganizationalCharts turn renderers on, because
        ' List.Contains compares whole strings with case-sensitive equality.
        If AllTypes.Contains("Tables") Then

            TableDefinitions = Document.TableDefinitions
            Table = New Renvetro.Tables.SSGear.PublishTable()

        End If

        If AllTypes.Contains("Charts") Then

            ChartDefinitions = Document.ChartDefinitions
            ColorChart = New Renvetro.Charts.CFX.Windows.Forms.ChartEditor()
            ColorChart.ImageFormat = Drawing.Imaging.ImageFormat.Png
            ChartSettingsWrapper = New Data.Fenbetix.ChartSettingsWrapper(Document.ContentModel.Data.SettingGroups.Item("ChartSettings"))

        End If

        If AllTypes.Contains("OrganizationalCharts") Then

            TreeChart = New DisplayTreeChart()
            OrgChartSettings = New OrgChartSettingsWrapper(Document.ContentModel.Data.SettingGroups.Item("OrgChartSettings"))

        End If

        Dim PublishDocumentVisitorFactory As New PublishDocumentVisitorFactory(SpreadsheetModel, _
                                                                          TableDefinitions, _
                                                                          Table, _
                                                                          ChartDefinitions, _
                                                                          ColorChart, _
                                                                          TreeChart, _
                                                                          Document.ContentModel)

        Dim PublishDocumentVisitor = PublishDocumentVisitorFactory.CreatePublishDocumentVisitor

        ' Premier is read once; a missing setting yields Nothing, which the OrElse below treats as
        ' allowing second-year detail.
        Dim Premier = Document.ContentModel.Data.SettingGroups.Item("PlanSettings").Item("Premier")

        With PublishDocumentVisitor

            .Allow2ndYear = (Premier Is Nothing OrElse Premier.Value) AndAlso Document.ContentModel.Data.SettingGroups.Item("PlanSettings").Item("AnnualDetail").Value
            .Document.Title = Document.ContentModel.Data.SettingGroups.Item("PlanSettings").Item("Title").Value

            Dim TopicSettingsWrapper As Data.Fenbetix.TopicSettingsWrapper = New Data.Fenbetix.TopicSettingsWrapper(Document.ContentModel.Data.SettingGroups.Item("TopicSettings"))

            .Document.SetDefaultFont(TopicSettingsWrapper.DefaultFont)

            Dim Academic = Document.ContentModel.Data.SettingGroups.Item("PlanSettings").Item("Academic")

            ' A missing Academic setting leaves the footer unset; AndAlso keeps Value from being
            ' read on Nothing.
            If Not Academic Is Nothing AndAlso Academic.Value Then
                .Document.WatermarkFooter = "Academic Edition"
            End If

        End With

        Return PublishDocumentVisitor

    End Function

End Class
