' Workbooks that can be looked up by string key or by position.
Imports System.Collections.Generic

<CLSCompliant(True)> _
Public Interface IWorkbookCollection
Inherits ICollection(Of IWorkbook)


Default ReadOnly Property Item(ByVal key As String) As IWorkbook
Default ReadOnly Property Item(ByVal index As Integer) As IWorkbook

End Interface
