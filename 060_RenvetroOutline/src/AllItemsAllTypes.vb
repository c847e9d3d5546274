' Shows every content item in one tree. A root outline factory fills the top level from the data
' groups, and each node whose ID is in the relation collection gets its own child factory, which
' lists that relation's nodes beneath it. The factory event handler links these two paths: it can
' cancel top-level additions and it creates or disposes child factories as nodes come and go.
' Relation handlers stay attached only while both a document and a relation collection are set,
' and Cleanup releases every factory and the outline nodes before each redraw and on disposal.
Imports System.ComponentModel
Imports Renvetro.Data
Imports Renvetro.Document
Imports Renvetro.Expert
Imports Renvetro.Fact

''' <summary>
''' Displays all items from the content tree regardless of which branch they belong to. Recursively adds any descendant
''' to prevent it from being orphaned.
''' </summary>
Partial Public Class AllItemsAllTypes
  Inherits AllItemsBase

  Private TreeNodeFactory As OutlineFactoryTreeview2(Of TypeAwareOutlineNode)
  Private SubTreeNodeFactories As New Dictionary(Of IOutlineNode, OutlineFactoryTreeview2(Of TypeAwareOutlineNode))
  Private OutlineNodes As IOutlineNodeCollection
  Private _RelationNodes As IRelationNodeCollection

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overrides Property Document() As Document.IDocument
    Get
      Return MyBase.Document
    End Get
    Set(ByVal value As Document.IDocument)
      ' Handlers come off the old document and relation pairing before the base setter swaps the
      ' document, so the old content model stops calling into this view.
      If Not _RelationNodes Is Nothing AndAlso Not _Document Is Nothing Then
        RemoveRelationHandlers(_RelationNodes, _Document.ContentModel)
      End If
      MyBase.Document = value
      If Not _RelationNodes Is Nothing AndAlso Not _Document Is Nothing Then
        AddRelationHandlers(_RelationNodes, _Document.ContentModel)
      End If
    End Set
  End Property

  Public Property RelationNodes() As IRelationNodeCollection
    Get
      Return _RelationNodes
    End Get
    Set(ByVal value As IRelationNodeCollection)
      If Not _RelationNodes Is Nothing AndAlso Not _Document Is Nothing Then
        RemoveRelationHandlers(_RelationNodes, _Document.ContentModel)
      End If
      _RelationNodes = value
      If Not _RelationNodes Is Nothing AndAlso Not _Document Is Nothing Then
        AddRelationHandlers(_RelationNodes, _Document.ContentModel)
      End If
    End Set
  End Property

  Private Sub _Document_OnClose(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Document.OnClose
    ' The relation collection is cleared first, while _Document is still set, so the guard in its
    ' setter lets RemoveRelationHandlers reach the content model; clearing Document first would
    ' skip that removal.
    RelationNodes = Nothing 'This will disconnect event handlers
    Document = Nothing
  End Sub

  ''' <summary>
  ''' This view never accepts inserts of any data type.
  ''' </summary>
  Public Overrides Function CanInsert(ByVal DataType As DataType, ByVal Node As Windows.Forms.TreeNode) As Boolean
    Return False
  End Function

  Public Overrides Function ToString() As String
    Return Text
  End Function

  Public Overrides Sub DrawOutline()
    ' Cleanup dereferences the root factory, which does not exist before the first draw.
    If Not TreeNodeFactory Is Nothing Then
      Cleanup()
    End If

    TreeView.BeginUpdate()

    UnselectItem()

    TreeView.Nodes.Clear()

    ' Building the root factory runs NotifyOutlineFactoryEvent, which reads _RelationNodes, so
    ' RelationNodes must be set before DrawOutline is called.
    OutlineNodes = DataItemInfo.DataGroups.CreateOutlineNodeCollection(Document.ContentModel)

    AddHandler OutlineNodes.BeginUpdate, AddressOf BeginUpdate
    AddHandler OutlineNodes.EndUpdate, AddressOf EndUpdate

    TreeNodeFactory = New OutlineFactoryTreeview2(Of TypeAwareOutlineNode)(Document.ContentModel, OutlineNodes, TreeView.Nodes)
    TreeNodeFactory.ID = "AllItemsAllTypes"
    TreeNodeFactory.UseRefreshOptimizedRemoveNodeHack = True
    AddHandler TreeNodeFactory.OutlineFactoryEvent, AddressOf NotifyOutlineFactoryEvent
    TreeNodeFactory.CreateNodeCollection()

    TreeView.ExpandAll()
    TreeView.EndUpdate()

  End Sub

  Private Sub Cleanup()
    For Each SubFactory As OutlineFactoryTreeview2(Of TypeAwareOutlineNode) In SubTreeNodeFactories.Values
      ' Child factories were subscribed to the base handler, so the same delegate target is
      ' removed here.
      RemoveHandler SubFactory.OutlineFactoryEvent, AddressOf MyBase.NotifyOutlineFactoryEvent
      SubFactory.Dispose()
    Next
    SubTreeNodeFactories.Clear()

    RemoveHandler TreeNodeFactory.OutlineFactoryEvent, AddressOf NotifyOutlineFactoryEvent
    TreeNodeFactory.Dispose()
    TreeNodeFactory = Nothing

    RemoveHandler OutlineNodes.BeginUpdate, AddressOf BeginUpdate
    RemoveHandler OutlineNodes.EndUpdate, AddressOf EndUpdate

    If TypeOf OutlineNodes Is IDisposable Then
      CType(OutlineNodes, IDisposable).Dispose()
    End If
    OutlineNodes = Nothing
  End Sub

  Protected Overrides Sub NotifyOutlineFactoryEvent(ByVal sender As Object, ByVal e As OutlineFactoryEventArgs)
    MyBase.NotifyOutlineFactoryEvent(sender, e)
    Select Case e.Action
      Case OutlineFactoryAction.BeforeNodeAdded
        ' An item is kept off the top level when ContainsLongID does not report its ID but
        ' SelectSingleNodeByLongID still finds a relation node for it.
        If _RelationNodes.ContainsLongID(e.LongID) = False Then
          Dim RelationNode As RelationNode = _RelationNodes.SelectSingleNodeByLongID(e.LongID)
          If Not RelationNode Is Nothing Then
            e.Cancel = True
          End If
        End If

      Case OutlineFactoryAction.AfterNodeAdded
        ' The child factory reports to the base handler, not this override, so its own nodes pass
        ' through without this relation logic. Setting e.Cancel after filling the node tells the
        ' root factory that the node's children are already handled.
        If _RelationNodes.ContainsLongID(e.LongID) Then 'sub node
          e.Node.RelationNode = _RelationNodes.ItemByLongID(e.LongID)

          Dim ProcedureTypeAwareTreeNodeFactory As New OutlineFactoryTreeview2(Of TypeAwareOutlineNode)(Document.ContentModel, e.Node.RelationNode.Nodes, CType(e.Node, TreeNode).Nodes, Nothing)

          SubTreeNodeFactories.Add(e.Node, ProcedureTypeAwareTreeNodeFactory)

          AddHandler ProcedureTypeAwareTreeNodeFactory.OutlineFactoryEvent, AddressOf MyBase.NotifyOutlineFactoryEvent
          ProcedureTypeAwareTreeNodeFactory.CreateNodeCollection()
          CType(e.Node, TreeNode).ExpandAll()
          e.Cancel = True
        End If
        Return

      ' The dictionary is keyed by tree node, so a removed node's child factory is disposed and
      ' dropped, and it no longer updates a node that has left the tree.
      Case OutlineFactoryAction.BeforeNodeRemoved 'assure the sub node factory is destroyed.
        If SubTreeNodeFactories.ContainsKey(e.Node) = True Then
          Dim ProcedureTypeAwareTreeNodeFactory As OutlineFactoryTreeview2(Of TypeAwareOutlineNode) = SubTreeNodeFactories(e.Node)
          RemoveHandler ProcedureTypeAwareTreeNodeFactory.OutlineFactoryEvent, AddressOf MyBase.NotifyOutlineFactoryEvent
          ProcedureTypeAwareTreeNodeFactory.Dispose()
          SubTreeNodeFactories.Remove(e.Node)
        End If
        Return

    End Select
  End Sub

  Private Function IsQualified(ByVal RelationNode As RelationNode, Optional ByVal DataItem As IDataItem = Nothing) As Boolean
    ' When no item is passed, it is looked up by the relation node's long ID.
    If DataItem Is Nothing Then
      DataItem = Document.ContentModel.Data.DataGroups.GetDataItem(RelationNode.LongID, True)
    End If
    ' Only PlanItem carries qualifiers to evaluate; any other item, including Nothing, counts as
    ' qualified.
    If TypeOf DataItem Is PlanItem = True Then
      Dim OutlineNodeItem As PlanItem = CType(DataItem, PlanItem)
      Return OutlineNodeItem.Qualifiers.Evaluate(Document.ContentModel.ExpertModel.ActionServicehandler)
    End If
    Return True
  End Function

  Private Function HasUnqualifiedParent(ByVal RelationNode As RelationNode) As Boolean
    ' Walks upward and returns True at the first unqualified ancestor, or False at the root. For
    ' example, with a qualified parent and an unqualified grandparent, the second pass returns
    ' True.
    Do
      RelationNode = RelationNode.ParentNode
      If Not RelationNode Is Nothing Then
        If Not IsQualified(RelationNode) Then
          Return True
        End If
      Else
        Return False
      End If
    Loop
  End Function

  Protected Overrides Function GetDataTypes() As System.Collections.Generic.IList(Of Renvetro.Document.DataType)
    Return Nothing
  End Function

  ''' <summary>
  ''' The guard skips Cleanup when the outline was never drawn or has already been cleaned up.
  ''' </summary>
  Private Sub AllItemsAllTypes_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    If Not TreeNodeFactory Is Nothing Then
      Cleanup()
    End If
  End Sub

End Class
