' Builds a report outline from the document's current outline and then adds an appendix section.
' The appendix holds every item of the DataGroupId type that the copy did not already include.
' GetOutline calls AddNodes, which walks the outline recursively and returns the IDs of the items
' it copied. GetOutline uses that ID list to skip duplicates when it fills the appendix, then
' passes the whole tree through FilterOutlineNodes. DataGroupId must be set before GetOutline
' runs, because it decides which nodes are kept and which data type fills the appendix.
Imports Renvetro.Document
Imports Renvetro.Data

Public Class AllItemsReport
    Implements IReport

    ''' <summary>
    ''' Compared with each node's DataGroup.ID in AddNodes, and used as the key into DataTypes for
    ''' the appendix contents.
    ''' </summary>
    Public DataGroupId As String

    ''' <summary>
    ''' Besides naming the report, this value becomes the appendix section's title and its centred
    ''' header text.
    ''' </summary>
    Private _Name As String = "All Items"
    Public Property Name() As String Implements IReport.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _Description As String
    Public Property Description() As String Implements IReport.Description
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Public Function GetOutline(ByVal Document As Renvetro.Document.IDocument) As Renvetro.Data.IOutlineNodeCollection Implements IReport.GetOutline
        Dim outline As New OutlineNodeCollection(Of OutlineNode)

        'copy all outline nodes
        Dim ids As List(Of String) = AddNodes(outline, Document.CurrentOutline)

        'create appendix section
        Dim item As ICloneable = Document.ContentModel.Data.DataGroups("Sections")("Appendix")
        ' The Title and Header changes below are made to this clone, and the Header is replaced
        ' with a new object, so the stored "Appendix" item keeps its own header.
        Dim sectionItem As Renvetro.Data.Sections.SectionItem = DirectCast(item.Clone(), Renvetro.Data.Sections.SectionItem)
        sectionItem.Title = _Name
        sectionItem.Header = New Renvetro.Data.Sections.HeaderFooterItem
        sectionItem.Header.TextCenter = _Name

        'add appendix node and its children
        Dim section As Renvetro.Data.OutlineNode = outline.Add(sectionItem)
        section.CachedDataItem = sectionItem
        Dim sectionNodes As Renvetro.Data.OutlineNodeCollection(Of Renvetro.Data.OutlineNode) = section.Nodes
        ' Only items not already copied are appended. For example, if the outline held items A and
        ' B and GetOutlineNodes yields A, B and C, only C goes into the appendix.
        For Each node As OutlineNode In Document.DataItemInfo.DataTypes(DataGroupId).GetOutlineNodes(Document.ContentModel)
            If ids.Contains(node.ID) = False Then
                sectionNodes.Add(node)
            End If
        Next
        sectionNodes = Nothing
        section = Nothing

        'filter, clean, renumber
        Return New Renvetro.Data.FilterOutlineNodes(outline).OutlineNodes
    End Function

    ''' <summary>
    ''' Copies matching nodes from Nodes into CurrentNodes and returns the IDs of every item it
    ''' copied at any depth; an empty list means nothing under Nodes matched.
    ''' </summary>
    Private Function AddNodes(ByRef CurrentNodes As IOutlineNodeCollection, _
                              ByVal Nodes As IOutlineNodeCollection) As List(Of String)
        Dim ids As New List(Of String)

        For Each node As Renvetro.Data.OutlineNode In Nodes
            Select Case node.DataGroup.ID
                Case "Sections"
                    ' The section is cloned with its numbering hidden and added straight away,
                    ' then removed again if no matching item turned up beneath it, so empty
                    ' sections are dropped.
                    Dim sectionItem As Renvetro.Data.Sections.SectionItem = DirectCast(node.GetDataItem().Clone(), Renvetro.Data.Sections.SectionItem)
                    sectionItem.Numbering.Visible = False
                    Dim section As Renvetro.Data.IOutlineNode = CurrentNodes.Add(sectionItem)
                    Dim sectionNodesIds As List(Of String) = AddNodes(section.Nodes, node.Nodes)
                    If sectionNodesIds.Count = 0 Then
                        CurrentNodes.Remove(section)
                    Else
                        ids.AddRange(sectionNodesIds)
                    End If
                ' The item's children go into the same collection as the item, not under it, so
                ' matching descendants come out as its siblings.
                Case DataGroupId
                    ids.Add(node.ID)
                    With CurrentNodes.Add(node.GetDataItem())
                        .IsQualified = node.IsQualified
                    End With
                    ids.AddRange(AddNodes(CurrentNodes, node.Nodes))
                ' Nodes of any other group are left out, but their descendants are still searched
                ' and lifted into the current level.
                Case Else
                    ids.AddRange(AddNodes(CurrentNodes, node.Nodes))
            End Select
        Next

        Return ids
    End Function

    Private _Key As String
    Public Property Key() As String Implements IReport.Key
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property

    Private _Enabled As Boolean = True
    Public Property Enabled() As Boolean Implements IReport.Enabled
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value
        End Set
    End Property
End Class
