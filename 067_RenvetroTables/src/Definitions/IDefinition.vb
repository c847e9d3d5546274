' Contract for reading, saving and removing a definition held in an IWorkbook.
Namespace Definitions
     <CLSCompliant(True)> _
Public Interface IDefinition
    Function GetDefinitions(ByVal workbook As IWorkbook) As Object

    Sub SaveDefinition(ByVal workbook As IWorkbook)
    Sub RemoveDefinition(ByVal workbook As IWorkbook)
End Interface

End Namespace
