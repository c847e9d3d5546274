' Two contracts: one holds a table view's active pane, scroll row and column, and address; the
' other keeps a last-saved ID that it reads from and saves to a workbook.
Namespace Definitions
    <CLSCompliant(True)> _
Public Interface ITableDefinitionViewState


    Property ActivePaneIndex() As Integer

    Property ScrollColumn() As Integer
    Property ScrollRow() As Integer

    Property Address() As String

End Interface

Public Interface ITableLastSavedID
    Property LastSavedID() As String

    Function ReadLastSavedID(ByVal workbook As IWorkbook) As String

    Sub SaveLastSavedID(ByVal workbook As IWorkbook)
End Interface


End Namespace
