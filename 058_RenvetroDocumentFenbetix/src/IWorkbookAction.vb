' One step that changes the workbook passed to Go.
Imports Renvetro.Tables

Public Interface IWorkbookAction
    Sub Go(ByVal Workbook As IWorkbook)
End Interface
