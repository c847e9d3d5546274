' Mirrors a TreeChartNode hierarchy into a WinForms TreeNodeCollection. The constructor stores the
' source chart nodes and the target collection. CreateNodeCollection clears that target, then
' recursively adds one expanded TreeNode per chart node, with the chart node's ID as both its key
' and its Tag.
Imports System.Windows.Forms

Public Class TreeviewFactory
    Private _treeNodes As TreeNodeCollection
    Private _treeChartNodes As TreeChartNodeCollection

    Public Sub New(ByVal treeChartNodes As TreeChartNodeCollection, ByVal treeNodes As TreeNodeCollection)
        _treeChartNodes = treeChartNodes
        _treeNodes = treeNodes
    End Sub

    Public Function CreateNodeCollection() As TreeNodeCollection
        _treeNodes.Clear()
        CreateNodeCollectionSub(_treeChartNodes, _treeNodes)
        Return _treeNodes
    End Function


    Public Sub CreateNodeCollectionSub(ByVal treeChartNodes As TreeChartNodeCollection, ByVal treeNodes As TreeNodeCollection)
        If treeChartNodes Is Nothing Or treeNodes Is Nothing Then Return
        Dim n As String
        Dim tn As TreeNode
        For Each t As TreeChartNode In treeChartNodes
            ' A non-empty subtitle is appended after a slash, so Title "A" with Subtitle "B" gives
            ' the label "A/B".
            If Not t.Subtitle Is Nothing AndAlso t.Subtitle <> "" Then
                n = t.Title + "/" + t.Subtitle
            Else
                n = t.Title
            End If
            tn = treeNodes.Add(t.ID, n)
            tn.Tag = t.ID
            CreateNodeCollectionSub(t.Nodes, tn.Nodes)
            tn.Expand()
        Next
    End Sub
End Class
