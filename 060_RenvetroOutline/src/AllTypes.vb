' Builds a tree view showing each data group as a root node, with that group's outline nodes
' filled in beneath it by a factory created for that group. Each redraw first disposes the
' previous factories and unhooks their event handlers, so handlers are not attached twice. The
' same teardown runs when the control is disposed. Insertion is allowed only for a creatable type
' that belongs to the data group of the target node's root.
Imports Renvetro.Document
Imports Renvetro.Expert
Imports Renvetro.Data

Public Class AllTypes
    Inherits AllItemsBase

    ''' <summary>
    ''' Kept so that Cleanup can unhook and dispose every factory from the last draw.
    ''' </summary>
    Private TreeNodeFactories As New List(Of OutlineFactoryTreeview2(Of TypeAwareOutlineNode))
    Private AllOutlineNodes As New List(Of IOutlineNodeCollection)

    Public Overrides Function ToString() As String
        Return "All Items"
    End Function

    Public Overrides Sub DrawOutline()
        ' Runs before the nodes are cleared so old factories stop feeding the tree being rebuilt.
        Cleanup()
        With TreeView
            .BeginUpdate()
            UnselectItem()
            .Nodes.Clear()
            ' The root node's key (its Name) is the group Id, which CanInsert later uses to find
            ' the group.
            For Each DataGroup As DataGroup In DataItemInfo.DataGroups
                PopulateOutlineNodes(Document.OutlineNodesCollections(DataGroup.Id), .Nodes.Add(DataGroup.Id, DataGroup.Name, DataGroup.Id, DataGroup.Id))
            Next
            .EndUpdate()
        End With
    End Sub

    Private Sub PopulateOutlineNodes(ByVal OutlineNodes As IOutlineNodeCollection, ByVal Node As TreeNode)
        AllOutlineNodes.Add(OutlineNodes)
        ' Update events from the collection are forwarded to this outline's handlers.
        AddHandler OutlineNodes.BeginUpdate, AddressOf BeginUpdate
        AddHandler OutlineNodes.EndUpdate, AddressOf EndUpdate
        Dim CurrentFactory As New Data.OutlineFactoryTreeview2(Of TypeAwareOutlineNode)(Document.ContentModel, OutlineNodes, Node.Nodes)
        TreeNodeFactories.Add(CurrentFactory)
        AddHandler CurrentFactory.OutlineFactoryEvent, AddressOf NotifyOutlineFactoryEvent
        ' The subscription comes first so that events raised while the initial nodes are built are
        ' still handled.
        CurrentFactory.CreateNodeCollection()
    End Sub

    Private Sub Cleanup()
        For Each TreeNodeFactory As Data.OutlineFactoryTreeview2(Of TypeAwareOutlineNode) In TreeNodeFactories
            RemoveHandler TreeNodeFactory.OutlineFactoryEvent, AddressOf NotifyOutlineFactoryEvent
            TreeNodeFactory.Dispose()
        Next
        TreeNodeFactories.Clear()
        For Each NodeCollection As IOutlineNodeCollection In AllOutlineNodes
            RemoveHandler NodeCollection.BeginUpdate, AddressOf BeginUpdate
            RemoveHandler NodeCollection.EndUpdate, AddressOf EndUpdate
        Next
        AllOutlineNodes.Clear()
    End Sub

    Protected Overrides Function GetDataTypes() As Collections.Generic.IList(Of DataType)
        Return DataItemInfo.DataTypes
    End Function

    Public Overrides Function CanInsert(ByVal DataType As DataType, ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        ' For a node three levels deep, GetElder climbs to its group root, and that root's Name
        ' picks the group.
        If (Node IsNot Nothing) AndAlso DataType.CanBeCreated AndAlso DataItemInfo.DataGroups(GetElder(Node).Name).Contains(DataType) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function GetElder(ByVal Node As TreeNode) As TreeNode
        If Node.Parent Is Nothing Then
            Return Node
        Else
            Return GetElder(Node.Parent)
        End If
    End Function

    Private Sub AllTypes_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Cleanup()
    End Sub
End Class
