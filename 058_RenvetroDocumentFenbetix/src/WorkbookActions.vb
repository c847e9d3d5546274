' A list of workbook actions that runs as one action, in list order, on one workbook.
Imports Renvetro.Tables

Public Class WorkbookActions
    Inherits Generic.List(Of IWorkbookAction)
    Implements IWorkbookAction

    Public Sub Go(ByVal Workbook As Renvetro.Tables.IWorkbook) Implements IWorkbookAction.Go
        For Each Action As IWorkbookAction In Me
            Action.Go(Workbook)
        Next
    End Sub
End Class
