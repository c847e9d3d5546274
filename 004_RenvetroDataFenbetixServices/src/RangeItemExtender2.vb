' Markup extension that applies hidden rows to RangeID in the spreadsheet's current workbook,
' fetches that range and optionally marks rows as selected.
Imports Renvetro.Tables

<Global.System.ComponentModel.DefaultProperty("SelectedRows")>
Public Class RangeItemExtender2
    Implements Renvetro.Xamlish.IMarkupExtension

    Public RangeID As String
    Public Spreadsheet As Renvetro.Tables.ISpreadsheetModel
    Public SelectedRows As Integer()
    Public StartRow As Integer
    Public TableID As String

    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Spreadsheet.CurrentWorkbook.ApplyHiddenRows(RangeID)


        Dim RangeItem = Spreadsheet.CurrentWorkbook.GetRangeItem(RangeID, False)

        ' An explicit SelectedRows array wins; otherwise a positive StartRow selects every row
        ' index from StartRow to the last, e.g. StartRow 2 with 5 rows selects 2, 3 and 4, while
        ' StartRow 0 or less selects nothing.
        If SelectedRows IsNot Nothing Then
            RangeItem.SetSelectedRows(SelectedRows)
        Else
            If StartRow > 0 Then
                Dim list As New ArrayList
                For i = StartRow To RangeItem.Rows.Count - 1
                    list.Add(i)
                Next
                RangeItem.SetSelectedRows(list.ToArray(GetType(Integer)))

            End If


        End If
        Return RangeItem

    End Function

    Private Sub HiddenRowsAlert(ByVal RangeItem As Renvetro.Tables.RangeItem)

    End Sub
End Class
