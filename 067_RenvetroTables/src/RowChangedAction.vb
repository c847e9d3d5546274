''' <summary>
''' Kinds of row change, starting with Unknown at zero.
''' </summary>
<CLSCompliant(True)> _
Public Enum RowChangedAction
Unknown
Remove
Add
InsertBefore
InsertAfter
End Enum
