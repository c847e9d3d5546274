' Markup extension that loads XLStream as an XLS document, wraps it in a spreadsheet model and
' returns that model's current workbook rather than the model.
Imports System.IO
Imports Renvetro.Xamlish
Imports Renvetro.Tables.SSGear

<Global.System.ComponentModel.DefaultProperty("XLStream")>
Public Class GetWorkbook
    Implements IMarkupExtension

    Public XLStream As Stream

    Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Dim workbookfile As New XLSDocument(XLStream)
        Dim spreadsheet As New Tables.SSGear.SpreadsheetModel(workbookfile)

        Return spreadsheet.CurrentWorkbook
    End Function

End Class
