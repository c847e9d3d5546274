Imports System.IO
Imports NPOI.HSSF.UserModel
Imports Renvetro.Data.Fenbetix.Services
Imports Renvetro.Fact
Imports Renvetro.Tables.SSGear
Imports Xunit

Public Class FormulaFactTests

    ''' <summary>
    ''' Facts read from the plan workbook: a formula is evaluated on it, a named range gives its
    ''' formatted cell, and a known setting shows the text of its "ps_" cell and passes on its
    ''' changes.
    ''' </summary>
    <Fact>
    Public Sub FactsEvaluatedOnWorkbook()
        Dim book As New HSSFWorkbook
        Dim sheet = book.CreateSheet("Logistics")
        sheet.CreateRow(0).CreateCell(0).SetCellValue(10)
        sheet.CreateRow(1).CreateCell(0).SetCellValue(32)
        Dim rate = sheet.CreateRow(2).CreateCell(0)
        rate.SetCellValue(0.05)
        rate.CellStyle = book.CreateCellStyle()
        rate.CellStyle.DataFormat = book.CreateDataFormat().GetFormat("0.0%")
        Dim name = book.CreateName()
        name.NameName = "ps_Rate"
        name.RefersToFormula = "Logistics!$A$3"
        name = book.CreateName()
        name.NameName = "Growth"
        name.RefersToFormula = "Logistics!$A$3"
        Dim st As New MemoryStream
        book.Write(st)
        st.Position = 0

        Dim setting As New StaticFact("Rate", 0.05)
        Dim settings As New Renvetro.Data.Services.FactDataSource
        settings.Facts.Add(setting)
        Dim source As New EvalWorkbookDataSource With {
            .Workbook = New SpreadsheetModel(New XLSDocument(st)), .Facts = settings}

        Assert.Equal(42.0, CDbl(source.GetFact("=SUM(A1:A2)").Value))
        Assert.Equal("5.0%", source.GetFact("=Growth").Value)

        Dim bound = source.GetFact("Rate")
        Dim changes As Integer
        AddHandler CType(bound, System.ComponentModel.INotifyPropertyChanged).PropertyChanged, Sub(s, e) changes += 1
        Assert.Equal("5.0%", bound.Value)
        setting.Value = 0.06
        Assert.Equal(1, changes)
    End Sub

End Class
