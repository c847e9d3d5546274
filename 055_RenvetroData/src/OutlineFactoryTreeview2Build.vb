Option Strict On
Option Explicit On

Imports System.Windows.Forms

''' <summary>
''' Copies the qualified nodes of the internal outline into the tree view, and inserts one node
''' when it becomes qualified.
''' </summary>
Partial Public Class OutlineFactoryTreeview2(Of T As {OutlineTreeNode, New})

  ''' <summary>
  ''' Rebuilds the tree nodes from the internal nodes, parent before children. Unqualified nodes
  ''' are left out together with their children.
  ''' </summary>
  Private Sub BuildOutlineFromInternalNodeCollection(ByVal internalNodes As IOutlineNodeCollection, ByVal treeNodes As OutlineTreeNodeCollection(Of T), ByVal clear As Boolean)
    If treeNodes Is Nothing Then Exit Sub
    treeNodes.OnBeginUpdate(Me)
    Try
      If clear Then
        Me.RemoveHandlers(treeNodes)
        treeNodes.Clear()
      End If
      If internalNodes Is Nothing Then Exit Sub
      For Each internalNode As OutlineNode In internalNodes
        If internalNode.IsQualified Then
          Dim treeNode As T = Me.CreateTreeNode(internalNode, treeNodes.Count, treeNodes)
          If treeNode Is Nothing Then Continue For
          Me.BuildOutlineFromInternalNodeCollection(internalNode.Nodes, CType(treeNode.Nodes, OutlineTreeNodeCollection(Of T)), False)
        End If
      Next
    Finally
      treeNodes.OnEndUpdate(Me)
    End Try
  End Sub

  Private Function CreateTreeNode(ByVal internalNode As OutlineNode, ByVal siblingIndex As Integer, ByVal treeNodes As OutlineTreeNodeCollection(Of T)) As T
    ' A BeforeNodeAdded handler can leave the node, and with it its children, out of the tree.
    Dim before As New OutlineFactoryEventArgs(OutlineFactoryAction.BeforeNodeAdded, internalNode, internalNode.CachedDataItem)
    Me.OnOutlineFactoryEvent(Me, before)
    If before.Cancel Then Return Nothing
    Dim treeNode As T = treeNodes.Insert(siblingIndex, internalNode.ID, internalNode.Title, internalNode.DataGroup)
    treeNode.CleanTitle = internalNode.CleanTitle
    treeNode.OutlineNumber = internalNode.OutlineNumber
    treeNode.DataItemType = internalNode.DataItemType
    treeNode.RelationNode = internalNode.RelationNode
    treeNode.CachedDataItem = internalNode.CachedDataItem
    DirectCast(treeNode, IOutlineNode).Checked = internalNode.Checked
    AddHandler internalNode.PropertyChanged, AddressOf Me.NotifyInternalNodePropertyChanged
    Dim e As New OutlineFactoryEventArgs(OutlineFactoryAction.AfterNodeAdded, treeNode)
    Me.OnOutlineFactoryEvent(Me, e)
    Return treeNode
  End Function

  ''' <summary>
  ''' A node that became qualified is inserted under its parent's tree node, after the tree
  ''' nodes of its qualified earlier siblings, with its qualified children. A node already in
  ''' the tree only takes the new title.
  ''' </summary>
  Private Sub RefreshOptimizedInsertNode(ByVal internalNode As OutlineNode)
    Dim treeNode As T = Me.FindOutlineNode(internalNode)
    If treeNode IsNot Nothing Then
      treeNode.Title = internalNode.Title
      treeNode.CleanTitle = internalNode.CleanTitle
      Exit Sub
    End If

    Dim siblings As IOutlineNodeCollection
    Dim treeNodes As OutlineTreeNodeCollection(Of T)
    If internalNode.Parent Is Nothing Then
      siblings = Me._internalOutlineNodes
      treeNodes = CType(MyBase.OutlineNodes, OutlineTreeNodeCollection(Of T))
    Else
      Dim parentTreeNode As T = Me.FindOutlineNode(CType(internalNode.Parent, OutlineNode))
      ' The parent is not shown, so neither is the node.
      If parentTreeNode Is Nothing Then Exit Sub
      siblings = internalNode.Parent.Nodes
      treeNodes = CType(parentTreeNode.Nodes, OutlineTreeNodeCollection(Of T))
    End If

    Dim siblingIndex As Integer = 0
    For Each sibling As OutlineNode In siblings
      If sibling Is internalNode Then Exit For
      If sibling.IsQualified AndAlso Me.FindOutlineNode(sibling) IsNot Nothing Then siblingIndex += 1
    Next

    treeNode = Me.CreateTreeNode(internalNode, siblingIndex, treeNodes)
    If treeNode Is Nothing Then Exit Sub
    Me.BuildOutlineFromInternalNodeCollection(internalNode.Nodes, CType(treeNode.Nodes, OutlineTreeNodeCollection(Of T)), False)
    Me.RefreshOptimizedOutlineNumbers(New RefreshOptimizedNodeSummary(treeNode, Nothing, RefreshOptimizedAction.NodeInserted))
  End Sub

  ''' <summary>
  ''' Title changes of an internal node are shown at once on its tree node.
  ''' </summary>
  Private Sub NotifyInternalNodePropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
    If e.PropertyName <> "Title" Then Exit Sub
    Dim internalNode As OutlineNode = DirectCast(sender, OutlineNode)
    Dim treeNode As T = Me.FindOutlineNode(internalNode)
    If treeNode IsNot Nothing Then
      treeNode.Title = internalNode.Title
      treeNode.CleanTitle = internalNode.CleanTitle
    End If
  End Sub

  ''' <summary>
  ''' Detaches the internal nodes shown by these tree nodes, at every depth.
  ''' </summary>
  Private Sub RemoveHandlers(ByVal treeNodes As OutlineTreeNodeCollection(Of T))
    If treeNodes Is Nothing OrElse Me._internalOutlineNodes Is Nothing Then Exit Sub
    For Each treeNode As T In treeNodes
      Dim internalNode As OutlineNode = Me.FindInternalCollectionOutlineNode(treeNode)
      If internalNode IsNot Nothing Then
        RemoveHandler internalNode.PropertyChanged, AddressOf Me.NotifyInternalNodePropertyChanged
      End If
      If treeNode.Nodes.Count > 0 Then Me.RemoveHandlers(CType(treeNode.Nodes, OutlineTreeNodeCollection(Of T)))
    Next
  End Sub

End Class
