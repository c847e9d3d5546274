''' <summary>
''' Generic operations to insert a node after or before this one, append a child (each optionally
''' dropping the node's previous relation), and remove children or the node itself.
''' </summary>
<CLSCompliant(True)> _
Public Interface ISetRelation(Of T)
    Sub InsertAfter(ByVal newNode As T, ByVal removePreviousRelation As Boolean)
    Sub InsertBefore(ByVal newNode As T, ByVal removePreviousRelation As Boolean)
    Sub AppendChild(ByVal newChild As T, ByVal removePreviousRelation As Boolean)
    Sub RemoveChild(ByVal child As T)
    Sub RemoveChild(ByVal childID As String, ByVal childGroupID As String)
    Sub RemoveAllChildren()
    Sub Remove()
End Interface
