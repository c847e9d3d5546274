Option Explicit On 

Imports Renvetro.Fact
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data
Imports Renvetro.Tables
Imports Renvetro.Charts
Imports System.Drawing

''' <summary>
''' Resets all the given Column Cell Formulas to it's default Formula.
''' </summary>
Public Class UpdateRange_RowReset
    Implements IDocumentAction

    Public RowIndex As Integer
    Public RangeItems As List(Of RangeItem)


    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run


        Dim Item As Tables.RangeItem

        For Each Item In RangeItems
            With Item
                ' RowIndex is applied to every range in the list, so it must be a valid row
                ' index in each of them. Each range is saved straight after its row is
                ' cleared.
                .Rows(RowIndex) = Nothing
                .Save()
            End With
        Next


    End Sub

End Class

''' <summary>
''' Removes any cell in any worksheet that matches the given background color.
''' </summary>
Public Class ClearCellByBgColor : Implements IWorkbookAction

    Public Color As Color

    Public Sub Go(ByVal Workbook As IWorkbook) Implements IWorkbookAction.Go
        ' The colour is passed as an HTML string. A named colour such as Color.Red gives
        ' "Red", Color.FromArgb(255, 0, 0) gives "#FF0000", and alpha is dropped, so colours
        ' differing only in alpha clear the same cells.
        Workbook.ClearBackgroundColors(New String() {ColorTranslator.ToHtml(Color)})
    End Sub

End Class

''' <summary>
''' Removes all data in all worksheets that match the given Range expression ("A1:B10")
''' </summary>
Public Class ClearRange : Implements IWorkbookAction

    Public Range As String

    Public Sub Go(ByVal Workbook As IWorkbook) Implements IWorkbookAction.Go
        ' The single Range expression is wrapped in a one-element array and applied to every
        ' worksheet.
        Workbook.ClearRanges(New String() {Range})
    End Sub

End Class
