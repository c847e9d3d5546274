''' <summary>
''' Event argument types for save notifications: one holds a flag set at construction, the other
''' holds a RangeItem given to its constructor.
''' </summary>
<CLSCompliant(True)> _
Public Class SaveAllTableDataEventArgs
    Public UpdateLastSavedProperties As Boolean
    Public Sub New(ByVal UpdateLastSavedProperties As Boolean)
        Me.UpdateLastSavedProperties = UpdateLastSavedProperties
    End Sub
End Class

<CLSCompliant(True)> _
Public Class SaveTableItemEventArgs
    Public RangeItem As RangeItem
    Public Sub New(ByVal rangeItem As Renvetro.Tables.RangeItem)
        Me.RangeItem = rangeItem
    End Sub
End Class
