' Workbook action that deletes the one worksheet named in Sheet.
Imports Renvetro.Tables

Public Class RemoveSheet
    Implements IWorkbookAction

    Public Sheet As String

    Public Sub Go(ByVal Workbook As Renvetro.Tables.IWorkbook) Implements IWorkbookAction.Go
        Workbook.RemoveWorksheets(New String() {Sheet})
    End Sub
End Class
