Imports Renvetro.Data

Partial Public Class AllItemsAllTypes

  ''' <summary>
  ''' Watches every relation node of the collection, so a sub-item added, moved or removed
  ''' under an item shows at once in the tree.
  ''' </summary>
  Private Sub AddRelationHandlers(ByVal RelationNodes As IRelationNodeCollection, ByVal ContentModel As ContentModel)
    For Each RelationNode As RelationNode In RelationNodes
      AddRelationHandlers(RelationNode)
    Next
  End Sub

  Private Sub AddRelationHandlers(ByVal RelationNode As RelationNode)
    AddHandler RelationNode.RelationNodesChanged, AddressOf RelationNodes_Changed
    For Each Child As RelationNode In RelationNode.Nodes
      AddRelationHandlers(Child)
    Next
  End Sub

  Private Sub RemoveRelationHandlers(ByVal RelationNodes As IRelationNodeCollection, ByVal ContentModel As ContentModel)
    For Each RelationNode As RelationNode In RelationNodes
      RemoveRelationHandlers(RelationNode)
    Next
  End Sub

  Private Sub RemoveRelationHandlers(ByVal RelationNode As RelationNode)
    RemoveHandler RelationNode.RelationNodesChanged, AddressOf RelationNodes_Changed
    For Each Child As RelationNode In RelationNode.Nodes
      RemoveRelationHandlers(Child)
    Next
  End Sub

  ''' <summary>
  ''' A new relation whose item or one of whose owners is not qualified stays hidden, so the tree
  ''' is left alone; any other change redraws it, keeping the selected item.
  ''' </summary>
  Private Sub RelationNodes_Changed(ByVal sender As Object, ByVal e As RelationNodesChangedEventArgs)
    If TreeNodeFactory Is Nothing OrElse Document Is Nothing Then Return
    Dim NewNode As RelationNode = Nothing
    If e IsNot Nothing Then NewNode = e.SelectedNode
    If NewNode IsNot Nothing Then
      If Not IsQualified(NewNode) OrElse HasUnqualifiedParent(NewNode) Then Return
      RemoveRelationHandlers(NewNode)
      AddRelationHandlers(NewNode)
    End If
    RememberPositionById(TreeView.SelectedNode)
    DrawOutline()
    RestorePositionById()
  End Sub

End Class
