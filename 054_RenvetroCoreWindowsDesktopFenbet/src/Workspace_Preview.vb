''' <summary>
''' Shows a preview of one table, optionally nested in its section, in an embedded HTML view
''' whenever TableId is assigned. The setter parses the IDs into relation nodes and builds an
''' outline collection through a factory using the "PlanSettings" setting group. It then asks
''' Printer for a publish document and renders the first published table node as HTML. Document,
''' Printer and any SectionId must be set before TableId, since the setter reads them immediately.
''' </summary>
Public Class Workspace_Preview

    Public Printer As Renvetro.Core.Print.IPrinter
    Public Document As Renvetro.Document.IDocument

    'Attribute zur Bestimmung des auszugebenden Elements
    Public SectionId As String
    Private _TableId As String
    Public Property TableId As String
        Get
            Return Me._TableId
        End Get
        Set(ByVal value As String)
            Me._TableId = value

            Dim oCollection As New Renvetro.Data.RelationNodeCollection
            Dim oSection As Renvetro.Data.RelationNode = Nothing

            Dim ptime As New Renvetro.Fact.ParseLongID(Me._TableId)
            Dim oTable As New Renvetro.Data.RelationNode(ptime.ID, ptime.GroupID)

            ' SectionId is read only here, so changing it later has no effect until TableId is
            ' assigned again.
            If Not String.IsNullOrEmpty(Me.SectionId) Then
                Dim pOutline As New Renvetro.Fact.ParseLongID(Me.SectionId)
                oSection = New Renvetro.Data.RelationNode(pOutline.ID, pOutline.GroupID)

                oSection.Nodes.Add(oTable)
                oCollection.Add(oSection)
            Else
                'ohne Abschnitt
                oCollection.Add(oTable)
            End If


            Dim oFactory As New Renvetro.Data.OutlineFactory(Of Renvetro.Data.OutlineNode)(Me.Document.ContentModel, oCollection, Me.Document.ContentModel.Data.SettingGroups("PlanSettings"))
            Dim prc As Renvetro.Data.IOutlineNodeCollection = oFactory.CreateNodeCollection

            'Publish Section(n)
            'Report und Content 
            Dim oPub As Renvetro.Publish.PublishDocument = Me.Printer.GetPublishDocument(Me.Document, prc)

            'HTML abspeichern
            Dim obj As New Renvetro.Tables.HTML.HTMLTableModel
            Dim oSheet As Renvetro.Publish.PublishSectionNode = Nothing

            Dim oNode As Renvetro.Publish.PublishNode
            ' With a section, the table is the first child of the first published node; without
            ' one, it is the first published node itself.
            If Not oSection Is Nothing Then
                'Section vorhanden
                oSheet = CType(oPub.Nodes(0), Renvetro.Publish.PublishSectionNode)
                oNode = oSheet.Nodes(0)
            Else
                'Nur Plantabelle (ohne Plankapitel)
                oNode = oPub.Nodes(0)
            End If

            obj.Deserialize(oNode.Text)

            ' Style sheets come only from a section head, so a bare table keeps the model's
            ' default styling.
            If Not oSheet Is Nothing Then
                obj.StyleSheet = oSheet.Head.Styles
            End If

            Me.HtmlViewIE1.DocumentText = obj.SerializeToHTML()

            prc.Dispose()
            oFactory.Dispose()
        End Set
    End Property

End Class
