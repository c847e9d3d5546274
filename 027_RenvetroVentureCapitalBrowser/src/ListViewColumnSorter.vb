Imports System.Collections

''' <summary>
''' Sorts list view items by the text of one column, ignoring case. Column 0 ascending by default,
''' so the list starts ordered by company name.
''' </summary>
Public Class ListViewColumnSorter
  Implements IComparer

  Public Property SortColumn As Integer = 0
  Public Property Order As SortOrder = SortOrder.Ascending

  Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
    If Order = SortOrder.None Then Return 0
    Dim Result As Integer = String.Compare(GetText(CType(x, ListViewItem)), GetText(CType(y, ListViewItem)), StringComparison.CurrentCultureIgnoreCase)
    If Order = SortOrder.Descending Then Return -Result
    Return Result
  End Function

  Private Function GetText(Item As ListViewItem) As String
    If SortColumn < Item.SubItems.Count Then Return Item.SubItems(SortColumn).Text
    Return String.Empty
  End Function

End Class
