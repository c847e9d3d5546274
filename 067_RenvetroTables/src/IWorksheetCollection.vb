''' <summary>
''' Worksheets managed by sheet name: check, add, rename, remove, and get a unique name, optionally
''' from a seed.
''' </summary>
<CLSCompliant(True)> _
Public Interface IWorksheetCollection

Function Contains(ByVal sheetName As String) As Boolean
Sub Add(ByVal sheetName As String)
Sub RenameWorkSheet(ByVal newName As String, ByVal oldName As String)
Function GetUniqueWorksheetName() As String
Function GetUniqueWorksheetName(ByVal seedName As String) As String
Sub Remove(ByVal sheetName As String)

End Interface
