''' <summary>
''' Insert or remove choice, with None as the first, zero value.
''' </summary>
<CLSCompliant(True)> _
Public Enum InsertRemoveEnum
None
Insert
InsertAfter
Remove
End Enum
