' Markup extension that returns the table range RangeID stored in the content model's "Tables"
' group under TableID. When a TableDataManager is present and the range is not yet stored, it
' first registers the range from the live workbook.
Imports Renvetro.Data
Imports Renvetro.Xamlish
Imports Renvetro.Behaviors
Imports Renvetro.Tables


Public Class RangeItemExtender
    Implements Renvetro.Xamlish.IMarkupExtension

    Public RangeID As String
    Public TableID As String
    Public ContentModel As Renvetro.Data.ContentModel
    Public TableDataManager As TableDataManager

    Private _PersistedRangeItem As Renvetro.Tables.RangeItem


    Public Function ProvideValue() As Object Implements IMarkupExtension.ProvideValue
        If TableDataManager IsNot Nothing Then
            TableDataManager.WorkbookSaveTableData(TableID)
        End If
        Dim result As RangeItem
        ' With no TableDataManager, the range must already be in Tableblocks.
        Dim TableItem As TableItem = CType(ContentModel.Data.DataGroups.Item("Tables").Item(TableID), TableItem)
        If (TableDataManager IsNot Nothing) AndAlso (Not TableItem.Tableblocks.Contains(RangeID)) Then
            result = TableDataManager.SpreadsheetModel.CurrentWorkbook.GetRangeItem(RangeID, False)
            TableItem.Tableblocks.Add(result)
            TableItem.Save()

            ' Re-read after Save so the final lookup sees the stored table item.
            TableItem = CType(ContentModel.Data.DataGroups.Item("Tables").Item(TableID), TableItem)
        End If
        result = TableItem.Tableblocks.Item(RangeID)
        If result IsNot Nothing Then
            ' An empty range gets one row and is saved, so a non-null result has at least one row.
            If result.Rows.Count = 0 Then
                result.Rows.Add()
                result.Save()
            End If

        End If
        Return result
    End Function

End Class
