Imports NPOI.HSSF.UserModel
Imports Renvetro.Tables.SSGear
Imports Xunit

Public Class WorksheetCollectionTests

    ' A table titled "Sales/Costs", which a sheet name can't hold, adds no sheet: none with a
    ' default name is left behind in the workbook.
    <Fact>
    Public Sub ATitleNoSheetCanTakeLeavesNoSheetBehind()
        Dim book As New HSSFWorkbook
        book.CreateSheet("Sales")
        Dim stream As New IO.MemoryStream
        book.Write(stream)
        stream.Position = 0
        Dim workbook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbookSet().Workbooks.OpenFromStream(stream)
        Dim sheets As New WorksheetCollection(workbook)
        sheets.Add("Sales/Costs")
        Assert.Equal(1, workbook.Worksheets.Count)
    End Sub

End Class
