Imports NPOI.HSSF.UserModel
Imports Renvetro.Tables.SSGear.Windows.Forms
Imports Xunit

Public Class FillCommandTests

    ' On a user's table, Fill Down on a one-row selection and Fill Right on a one-column one have
    ' nothing to fill: the row below and the column to the right keep their values.
    <Fact>
    Public Sub FillOnOneRowOrColumnLeavesTheNextOneAsItWas()
        Dim book As New HSSFWorkbook
        Dim sheet As NPOI.SS.UserModel.ISheet = book.CreateSheet("Sales")
        For r As Integer = 0 To 1
            Dim row As NPOI.SS.UserModel.IRow = sheet.CreateRow(r)
            row.CreateCell(0).SetCellValue(r * 2 + 1.0)
            row.CreateCell(1).SetCellValue(r * 2 + 2.0)
        Next
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xls")
        Using file As IO.FileStream = IO.File.Create(path)
            book.Write(file)
        End Using
        Using view As New SpreadsheetGear.Windows.Forms.WorkbookView
            view.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(path)
            view.Tag = "UserAdded"
            view.RangeSelection = view.ActiveWorksheet.Cells("A1:B1")
            Call New FillCommand("fillDown", "fillDown", view).Execute()
            view.RangeSelection = view.ActiveWorksheet.Cells("A1:A2")
            Call New FillCommand("fillRight", "fillRight", view).Execute()
            Assert.Equal(New Object() {1.0, 2.0, 3.0, 4.0}, (From a In {"A1", "B1", "A2", "B2"} Select view.ActiveWorksheet.Cells(a).Value).ToArray())
        End Using
        IO.File.Delete(path)
    End Sub

End Class
