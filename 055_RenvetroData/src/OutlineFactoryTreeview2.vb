' Mirrors an outline built by an inner OutlineFactory(Of OutlineNode) into a Windows Forms tree of
' T nodes. Each constructor sets the content model, creates or takes over the inner factory, and
' wraps the given TreeNodeCollection as the visible outline collection. CreateNodeCollection
' builds the inner collection once and copies it into the tree. After that, AfterBuildOutline
' events from the inner factory drive RefreshOptimized, which either changes a single tree node or
' rebuilds the whole tree while keeping its expand state. Begin and end update notifications from
' the inner collection are forwarded to the tree collection, and Dispose disposes the inner
' factory only when this class created it.
Option Strict On
Option Explicit On

Imports Renvetro.Fact
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.ComponentModel.Design
Partial Public Class OutlineFactoryTreeview2(Of T As {OutlineTreeNode, New})
  Inherits OutlineFactoryBase(Of T)


#Region "Constructor"

  Public Sub New(ByVal contentModel As ContentModel, ByVal relationNodes As IRelationNodeCollection, ByVal treeNodes As TreeNodeCollection, ByVal qualifierFacts As IDataItemCollection)
    MyBase.New()

    MyBase.ContentModel = contentModel
    ' Assigning through InternalFactory stores the factory in a WithEvents field, so its
    ' OutlineFactoryEvent is wired to internalFactory_OutlineFactoryEvent before the tree
    ' collection exists.
    Me.InitializeInternalfactory(contentModel, relationNodes, qualifierFacts)
    Dim tempOutlineTreeNodeCollection As OutlineTreeNodeCollection(Of T) = New OutlineTreeNodeCollection(Of T)(treeNodes, "")
    Me.OutlineNodes = tempOutlineTreeNodeCollection
  End Sub

  Public Sub New(ByVal contentmodel As ContentModel, ByVal dataItems As IDataItemCollection, ByVal treeNodes As Windows.Forms.TreeNodeCollection, ByVal qualifierFacts As IDataItemCollection)
    MyBase.New()

    MyBase.ContentModel = contentmodel

    Me.InitializeInternalfactory(contentmodel, dataItems, qualifierFacts)
    Dim tempOutlineTreeNodeCollection As OutlineTreeNodeCollection(Of T) = New OutlineTreeNodeCollection(Of T)(treeNodes, "")
    Me.OutlineNodes = tempOutlineTreeNodeCollection
  End Sub

  Public Sub New(ByVal contentmodel As ContentModel, ByVal internalOutlineNodes As OutlineNodeCollection(Of OutlineNode), ByVal treeNodes As Windows.Forms.TreeNodeCollection)
    MyBase.New()
    MyBase.ContentModel = contentmodel
    ' The caller supplies an already built inner collection, so AutoDisposeInternalFactory stays
    ' False and Dispose will not dispose the factory taken from it.
    Me.InternalOutlineNodes = internalOutlineNodes
    Dim tempOutlineTreeNodeCollection As OutlineTreeNodeCollection(Of T) = New OutlineTreeNodeCollection(Of T)(treeNodes, "")
    Me.OutlineNodes = tempOutlineTreeNodeCollection
    Try
      ' Recovers the factory that built the supplied collection so its events reach this class; if
      ' the cast fails the exception is ignored and InternalFactory stays Nothing.
      Me._internalFactory = CType(Me._internalOutlineNodes.Factory, OutlineFactory(Of OutlineNode))
    Catch

    End Try

  End Sub


#End Region

#Region "Initialize Internal factory"

  ''' <summary>
  ''' True only when one of the InitializeInternalfactory overloads created the inner factory;
  ''' Dispose uses it to decide whether to dispose that factory.
  ''' </summary>
  Private Property AutoDisposeInternalFactory() As Boolean

  Private Sub InitializeInternalfactory(ByVal contentModel As ContentModel, ByVal relationNodes As IRelationNodeCollection, ByVal qualifierFacts As IDataItemCollection)
    Me.AutoDisposeInternalFactory = True
    Me.InternalFactory = New OutlineFactory(Of OutlineNode)(contentModel, relationNodes, qualifierFacts)
  End Sub

  Private Sub InitializeInternalfactory(ByVal contentModel As ContentModel, ByVal dataItems As IDataItemCollection, ByVal qualifierFacts As IDataItemCollection)
    Me.AutoDisposeInternalFactory = True
    Me.InternalFactory = New OutlineFactory(Of OutlineNode)(contentModel, dataItems, qualifierFacts)
  End Sub


#End Region

#Region "Build Outline"
  Public Overrides Function CreateNodeCollection() As IOutlineNodeCollection
    If Me._internalOutlineNodes Is Nothing AndAlso Me.InternalFactory IsNot Nothing Then
      'this is an optimization so we do not need to rebuild the internal collection everytime we build the outline
      Me._internalOutlineNodes = CType(Me.InternalFactory.CreateNodeCollection(), OutlineNodeCollection(Of OutlineNode))
    End If
    ' The copy into the tree runs on every call, even when the inner collection was cached, so the
    ' tree always reflects the current inner nodes.
    Me.BuildOutlineFromInternalNodeCollection(Me._internalOutlineNodes, CType(Me.OutlineNodes, OutlineTreeNodeCollection(Of T)), True)
    ' Numbers are applied after the copy so that they follow the final order of the tree nodes.
    If MyBase.UseOutlineNumbering Then
      MyBase.OutlineNodes.ApplyOutlineNumbers("", Nothing)
    End If
    Return MyBase.OutlineNodes
  End Function
#End Region
#Region "NotifyFactChanged"
  Public Overrides Sub NotifyFactChanged(ByVal sender As Object, ByVal e As Renvetro.Fact.FactChangedEventArgs)
    ' Fact changes go only to the inner factory; the tree changes only through the events that
    ' factory raises back to this class.
    Me.InternalFactory.NotifyFactChanged(sender, e)
  End Sub
#End Region
#Region "Refresh"
  Public Overrides Sub Refresh()

    Me.InternalFactory.Refresh()
  End Sub
#End Region
#Region "Optimized refresh"

  ''' <summary>
  ''' The cast means the argument must be an inner collection node, not a tree node. A qualified
  ''' node is inserted and an unqualified one removed, and the next sibling is looked up before the
  ''' removal, while the node is still in the collection.
  ''' </summary>
  Public Overrides Sub RefreshOptimized(ByVal node As IOutlineNode)
    'optimized refresh, specifying which node in the collection has it status changed
    Dim internalNode As OutlineNode = DirectCast(node, OutlineNode)
    Dim outlineNumberStartNode As IOutlineNode
    Dim outlineNumberNextNode As IOutlineNodeCollection = Nothing
    outlineNumberStartNode = Nothing
    If internalNode.IsQualified Then
      'Node is qualified
      'node was previously unqualified, so it has to be inserted
      Me.RefreshOptimizedInsertNode(CType(node, OutlineNode))
      If MyBase.UseOutlineNumbering Then
        outlineNumberStartNode = MyBase.OutlineNodes.SelectSingleNode(node.RelationNode)
      End If
    Else
      'node is no longer qualified, so it has to be removed
      If MyBase.UseOutlineNumbering Then
        outlineNumberStartNode = MyBase.OutlineNodes.SelectNextSiblingNode(node)
      End If
      Me.RefreshOptimizedRemoveNode(CType(node, OutlineNode))

    End If


  End Sub

  Public Overrides Sub RefreshOptimized()
    'full refresh. If the outline exists, some of the nodes might lose their expanded/collapse state
    'when the outline is built. We save the expand/collapse state so we can restore it afterwards
    Dim saveRestoreOutlineNodeState As Boolean = False
    Dim nodeExpandedState As Hashtable

    ' An empty tree has no state to keep, so saving, handler removal and restoring are all
    ' skipped.
    If MyBase.OutlineNodes.Count > 0 Then
      saveRestoreOutlineNodeState = True
      nodeExpandedState = New Hashtable
      'save the node state
      Me.SaveNodeExpandedState(MyBase.OutlineNodes, nodeExpandedState)
      'remove event handlers
      Me.RemoveHandlers(CType(MyBase.OutlineNodes, OutlineTreeNodeCollection(Of T)))
    End If

    ' Rebuilds from the cached inner collection without asking the inner factory to build again,
    ' because this runs in response to that factory's own AfterBuildOutline event.
    Me.BuildOutlineFromInternalNodeCollection(Me._internalOutlineNodes, CType(Me.OutlineNodes, OutlineTreeNodeCollection(Of T)), True)
    If MyBase.UseOutlineNumbering Then
      MyBase.OutlineNodes.ApplyOutlineNumbers("", Nothing)
    End If
    If saveRestoreOutlineNodeState Then
      'restore node status
      Me.RestoreNodeExpandedState(MyBase.OutlineNodes, nodeExpandedState)
    End If

  End Sub


  ''' <summary>
  ''' Walks the tree depth first and records per node ID whether to expand it: leaves are recorded
  ''' as True, and True is also recorded when the cast to TreeNode throws. Only the first node seen
  ''' with a given ID is recorded. For example, if two nodes have ID "A", the first collapsed and
  ''' the second expanded, both get the first node's False and neither is expanded on restore.
  ''' </summary>
  Private Sub SaveNodeExpandedState(ByVal nodes As IOutlineNodeCollection, ByVal nodeExpandedState As Hashtable)
    If nodes Is Nothing Then
      Return
    End If

    If nodes.Count = 0 Then
      Return
    End If
    Dim node As IOutlineNode
    For Each node In nodes
      If Not nodeExpandedState.ContainsKey(node.ID) Then
        Try
          If node.Nodes.Count = 0 Then
            nodeExpandedState.Add(node.ID, True)
          Else
            nodeExpandedState.Add(node.ID, CType(node, TreeNode).IsExpanded)
          End If
        Catch
          nodeExpandedState.Add(node.ID, True)
        End Try

      End If
      Me.SaveNodeExpandedState(node.Nodes, nodeExpandedState)
    Next
  End Sub
  ''' <summary>
  ''' Expands nodes recorded as True and any node whose ID was not recorded, such as nodes that
  ''' appeared since the save. Nodes recorded as False are left as the rebuild produced them.
  ''' Children are visited after their parent.
  ''' </summary>
  Private Sub RestoreNodeExpandedState(ByVal nodes As IOutlineNodeCollection, ByVal nodeExpandedState As Hashtable)
    If nodes Is Nothing Then
      Return
    End If

    If nodes.Count = 0 Then
      Return
    End If
    Dim node As IOutlineNode
    For Each node In nodes
      If nodeExpandedState.ContainsKey(node.ID) Then
        If CBool(nodeExpandedState(node.ID)) Then
          CType(node, TreeNode).Expand()
        End If
      Else 'expand any nodes not in the table
        CType(node, TreeNode).Expand()
      End If

      Me.RestoreNodeExpandedState(node.Nodes, nodeExpandedState)
    Next
  End Sub
  ''' <summary>
  ''' When True, removal takes every tree node with the inner node's ID and the same DataGroup ID,
  ''' raising BeforeNodeRemoved for each, and finds no sibling for renumbering. When False, only the
  ''' node found by FindOutlineNode is removed.
  ''' </summary>
  Public UseRefreshOptimizedRemoveNodeHack As Boolean = False
  Private Sub RefreshOptimizedRemoveNode(ByVal internalCollectionNode As OutlineNode)

    Dim outlineNumberNextNode As IOutlineNode
    If UseRefreshOptimizedRemoveNodeHack Then
      Try
        ' Any exception during selection or removal is ignored, which leaves the remaining matches
        ' in place.
        Dim nodes As Collections.ObjectModel.Collection(Of IOutlineNode) = MyBase.OutlineNodes.SelectNodes(internalCollectionNode.ID)

        For Each outlineTreeNode As T In nodes
          If outlineTreeNode.DataGroup.ID = internalCollectionNode.DataGroup.ID Then
            Dim outlineFactoryEventArgs As New OutlineFactoryEventArgs(OutlineFactoryAction.BeforeNodeRemoved, outlineTreeNode)
            Me.OnOutlineFactoryEvent(Me, outlineFactoryEventArgs)
            MyBase.OutlineNodes.Remove(outlineTreeNode)
          End If
        Next


      Catch

      End Try
    Else


      Dim outlineTreeNode As T = Me.FindOutlineNode(internalCollectionNode)
      If outlineTreeNode IsNot Nothing Then
        If MyBase.UseOutlineNumbering Then
          ' The next sibling is captured before Remove, while the node still has a position;
          ' renumbering later restarts at that sibling.
          outlineNumberNextNode = MyBase.OutlineNodes.SelectNextSiblingNode(outlineTreeNode)
        End If
        MyBase.OutlineNodes.Remove(outlineTreeNode)
      End If
    End If
    ' When no sibling was captured, as for a last child or on the DataGroup path,
    ' RefreshOptimizedOutlineNumbers does nothing.
    Me.RefreshOptimizedOutlineNumbers(New RefreshOptimizedNodeSummary(Nothing, outlineNumberNextNode, RefreshOptimizedAction.NodeRemoved))

  End Sub

  ''' <summary>
  ''' Renumbers from the changed position onward within one level: a root-level node goes through
  ''' the top collection, any other node through its parent's child collection. NodeInserted starts
  ''' at the inserted node and NodeRemoved at the sibling that followed the removed one. Any failure
  ''' is ignored and the existing numbers stay.
  ''' </summary>
  Private Sub RefreshOptimizedOutlineNumbers(ByVal summary As RefreshOptimizedNodeSummary)
    Try

      'clean up outline numbers after the removed node
      If summary IsNot Nothing Then
        If MyBase.UseOutlineNumbering Then
          Select Case summary.Action
            Case RefreshOptimizedAction.NodeInserted
              If summary.Node Is Nothing Then
                Exit Select
              End If
              If summary.Node.Parent Is Nothing Then
                MyBase.OutlineNodes.ApplyOutlineNumbers(summary.Node)
              Else
                summary.Node.Parent.Nodes.ApplyOutlineNumbers(summary.Node)
              End If
            Case RefreshOptimizedAction.NodeRemoved
              If summary.NextSiblingNode Is Nothing Then
                Exit Select
              End If

              If summary.NextSiblingNode.Parent Is Nothing Then
                MyBase.OutlineNodes.ApplyOutlineNumbers(summary.NextSiblingNode)
              Else
                summary.NextSiblingNode.Parent.Nodes.ApplyOutlineNumbers(summary.NextSiblingNode)
              End If
          End Select
        End If

      End If

    Catch
    End Try


  End Sub

  ''' <summary>
  ''' Among tree nodes sharing the ID, a match is first tried by LongID when both sides have one,
  ''' then by the identical RelationNode instance. The first match wins, and Nothing is returned
  ''' when no candidate matches. A candidate whose LongID differs can still match by RelationNode.
  ''' </summary>
  Private Function FindOutlineNode(ByVal internalCollectionNode As OutlineNode) As T
    'find the node with a particular longID
    Dim nodes As Collections.ObjectModel.Collection(Of IOutlineNode) = MyBase.OutlineNodes.SelectNodes(internalCollectionNode.ID)


    For Each outlineTreeNode As T In nodes
      If outlineTreeNode.LongID IsNot Nothing Then
        If internalCollectionNode.LongID IsNot Nothing Then
          If outlineTreeNode.LongID = internalCollectionNode.LongID Then
            Return outlineTreeNode
          End If
        End If

      End If

      If outlineTreeNode.RelationNode Is internalCollectionNode.RelationNode Then
        Return outlineTreeNode
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Reverse lookup from a tree node to its inner node: the ID narrows the candidates, then the
  ''' RelationNode reference must be the same instance.
  ''' </summary>
  Private Function FindInternalCollectionOutlineNode(ByVal node As T) As OutlineNode
    'find the node with a particular relation node
    Dim nodes As Collections.ObjectModel.Collection(Of OutlineNode) = Me._internalOutlineNodes.SelectNodes(node.ID)
    For Each outlineTreeNode As OutlineNode In nodes
      If outlineTreeNode.RelationNode Is node.RelationNode Then
        Return outlineTreeNode
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Reference equality on RelationNode means a different instance with equal content does not
  ''' match.
  ''' </summary>
  Private Function FindOutlineNode(ByVal relationNode As RelationNode) As T
    'find the node with a particular relation node
    Dim nodes As Collections.ObjectModel.Collection(Of IOutlineNode) = MyBase.OutlineNodes.SelectNodes(relationNode.ID)
    For Each outlineTreeNode As T In nodes
      If outlineTreeNode.RelationNode Is relationNode Then
        Return outlineTreeNode
      End If
    Next
    Return Nothing
  End Function

#End Region


#Region "Properties"


  ''' <summary>
  ''' Qualifier subscriptions are stored on the inner factory; this class keeps no copy.
  ''' </summary>
  Public Overrides Property SubscribedQualifierFacts() As DataItemCollection(Of DataItem)
    Get
      Return Me.InternalFactory.SubscribedQualifierFacts
    End Get
    Set(ByVal value As DataItemCollection(Of DataItem))
      Me.InternalFactory.SubscribedQualifierFacts = value
    End Set
  End Property


#End Region


#Region "IDisposable Support"
  Private disposedValue As Boolean = False        ' To detect redundant calls

  ' IDisposable
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
      ' The flag is set first, so a repeated Dispose does nothing even if the cleanup below throws
      ' partway.
      Me.disposedValue = True
      If disposing Then
        Try
          Me.RemoveHandlers(DirectCast(MyBase.OutlineNodes, OutlineTreeNodeCollection(Of T)))
          ' A factory recovered from a supplied collection is only released here, not disposed.
          If Me.AutoDisposeInternalFactory Then
            Me.InternalFactory.Dispose()
          End If
          ' Setting the WithEvents fields to Nothing detaches the handlers wired with Handles.
          Me.InternalFactory = Nothing
          Me.InternalOutlineNodes = Nothing
        Catch
        End Try

      End If

    End If
  End Sub

#End Region


#Region "Internal Factory"
  ''' <summary>
  ''' Only two actions are handled. An AfterBuildOutline that names a node triggers the single-node
  ''' refresh, and one without a node triggers a full rebuild. A BeforeAutoRefresh is cancelled when
  ''' the tree collection has UseAutoRefresh off.
  ''' </summary>
  Private Sub internalFactory_OutlineFactoryEvent(ByVal sender As Object, ByVal e As OutlineFactoryEventArgs) Handles _internalFactory.OutlineFactoryEvent

    Select Case e.Action
      Case OutlineFactoryAction.AfterBuildOutline
        If e.Node IsNot Nothing Then
          Me.RefreshOptimized(e.Node)
        Else
          Me.RefreshOptimized()
        End If
      Case OutlineFactoryAction.BeforeAutoRefresh
        e.Cancel = Not Me.OutlineNodes.UseAutoRefresh
      Case OutlineFactoryAction.AfterNodeAdded
      Case OutlineFactoryAction.NodeRemoved

      Case OutlineFactoryAction.BeforeNodeRemoved

      Case OutlineFactoryAction.BeforeBuildOutline
      Case Else

    End Select
  End Sub
  Private WithEvents _internalOutlineNodes As OutlineNodeCollection(Of OutlineNode)
  Public Property InternalOutlineNodes() As OutlineNodeCollection(Of OutlineNode)
    Get
      Return Me._internalOutlineNodes
    End Get
    Set(ByVal value As OutlineNodeCollection(Of OutlineNode))
      Me._internalOutlineNodes = value
    End Set
  End Property
  Private WithEvents _internalFactory As OutlineFactory(Of OutlineNode)
  Public Property InternalFactory() As OutlineFactory(Of OutlineNode)
    Get
      Return Me._internalFactory
    End Get
    Set(ByVal value As OutlineFactory(Of OutlineNode))
      Me._internalFactory = value

    End Set
  End Property

  ''' <summary>
  ''' Forwards the inner collection's begin-update notification to the tree collection, with this
  ''' factory as the sender.
  ''' </summary>
  Private Sub _internalOutlineNodes_BeginUpdate(ByVal sender As Object) Handles _internalOutlineNodes.BeginUpdate
    MyBase.OutlineNodes.OnBeginUpdate(Me)
  End Sub

  Private Sub _internalOutlineNodes_EndUpdate(ByVal sender As Object) Handles _internalOutlineNodes.EndUpdate
    MyBase.OutlineNodes.OnEndUpdate(Me)
  End Sub


#End Region


End Class
