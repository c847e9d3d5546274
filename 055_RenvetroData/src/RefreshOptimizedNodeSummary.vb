''' <summary>
''' Plain record of a node, the sibling that follows it and the refresh action to apply, all set by
''' the constructor.
''' </summary>
Public Class RefreshOptimizedNodeSummary
    Public Node As IOutlineNode
    Public NextSiblingNode As IOutlineNode
    Public Action As RefreshOptimizedAction

    Public Sub New(ByVal node As IOutlineNode, ByVal nextSiblingNode As IOutlineNode, _
          ByVal action As RefreshOptimizedAction)
        Me.Node = node
        Me.NextSiblingNode = nextSiblingNode
        Me.Action = action
    End Sub
End Class
