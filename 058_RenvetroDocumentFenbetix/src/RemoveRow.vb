' Workbook action that removes the rows covered by the range named in Range.
Imports Renvetro.Tables

Public Class RemoveRow
    Implements IWorkbookAction

    Public Sheet As String
    Public Range As String

    Public Sub Go(ByVal Workbook As Renvetro.Tables.IWorkbook) Implements IWorkbookAction.Go
        Workbook.RemoveRows(New String() {Range})
    End Sub
End Class
