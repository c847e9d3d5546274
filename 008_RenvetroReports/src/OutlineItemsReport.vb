' Builds a report outline holding only the document's items of the DataGroupId type, together with
' the sections that contain them. GetOutline starts a new collection and calls AddNodes, which
' walks the current outline recursively, copies the matching nodes and reports whether anything
' was kept. The result then goes through FilterOutlineNodes. DataGroupId must be set before
' GetOutline is called.
Imports Renvetro.Document
Imports Renvetro.Data

Public Class OutlineItemsReport
    Implements IReport

    Public DataGroupId As String

    Private _Name As String = "Outline Items"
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

        'copy nodes that have DataGroup
        AddNodes(outline, Document.CurrentOutline)

        'filter, clean, renumber
        Return New Renvetro.Data.FilterOutlineNodes(outline).OutlineNodes
    End Function

    ''' <summary>
    ''' Returns True when at least one matching item was copied somewhere below Nodes; callers use
    ''' this to decide whether a section is worth keeping.
    ''' </summary>
    Private Function AddNodes(ByRef CurrentNodes As IOutlineNodeCollection, _
                              ByVal Nodes As IOutlineNodeCollection) As Boolean
        Dim haveChildren As Boolean = False

        For Each node As Renvetro.Data.OutlineNode In Nodes
            Select Case node.DataGroup.ID
                Case "Sections"
                    Dim sectionItem As Renvetro.Data.Sections.SectionItem = DirectCast(node.GetDataItem().Clone(), Renvetro.Data.Sections.SectionItem)
                    sectionItem.Numbering.Visible = False
                    Dim section As Renvetro.Data.IOutlineNode = CurrentNodes.Add(sectionItem)
                    ' A section survives only if its subtree held a matching item; otherwise the
                    ' section that was just added is taken out again.
                    If AddNodes(section.Nodes, node.Nodes) = False Then
                        'no nodes
                        CurrentNodes.Remove(section)
                    Else
                        'have to have children
                        haveChildren = True
                    End If
                Case DataGroupId
                    With CurrentNodes.Add(node.GetDataItem())
                        .IsQualified = node.IsQualified
                    End With
                    ' Children are copied into the current level, not beneath the item. The return
                    ' value is not needed because this item alone already makes haveChildren True.
                    AddNodes(CurrentNodes, node.Nodes)
                    haveChildren = True
                Case Else
                    ' The recursive call is the left operand, so it always runs; Or then keeps any
                    ' earlier True.
                    haveChildren = AddNodes(CurrentNodes, node.Nodes) Or haveChildren
            End Select
        Next

        Return haveChildren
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
