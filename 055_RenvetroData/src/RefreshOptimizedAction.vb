''' <summary>
''' Two kinds of node change: inserted or removed.
''' </summary>
Public Enum RefreshOptimizedAction
    NodeInserted
    NodeRemoved
End Enum
