''' <summary>
''' Inserts or deletes the row or column of the table cell holding the selection: the ids
''' insertRow, insertColumn, deleteRow and deleteColumn. New rows and columns go after the
''' current one.
''' </summary>
<CLSCompliant(False)> _
Public Class WebBrowserTableCellCommand
    Inherits WebBrowserCommand

    Public Sub New(ByVal id As String, ByVal webBrowser As System.Windows.Forms.WebBrowser)
        MyBase.New(id, id, webBrowser)
    End Sub

    Public Overrides Function Enabled() As Boolean
        Try
            ' Any failure in the lookup, such as no loaded document, counts as disabled.
            Return GetParentElement(WebBrowser, "TD") IsNot Nothing
        Catch
            Return False
        End Try
    End Function

    Public Overrides Function State() As Boolean
        Return False
    End Function

    Public Overrides Function Value() As Object
        Return Nothing
    End Function

    Public Overrides Sub Execute(ByVal args As Object)
        Dim cell As mshtml.IHTMLTableCell = TryCast(GetParentElement(WebBrowser, "TD"), mshtml.IHTMLTableCell)
        Dim row As mshtml.IHTMLTableRow = TryCast(GetParentElement(WebBrowser, "TR"), mshtml.IHTMLTableRow)
        Dim table As mshtml.IHTMLTable = WebBrowserInsertTableCommand.GetTableElement(WebBrowser)
        ' All three must enclose the selection; otherwise nothing changes and the document stays
        ' unmarked.
        If cell Is Nothing OrElse row Is Nothing OrElse table Is Nothing Then Return

        Select Case WebBrowserCommandId
            Case "insertRow"
                ' Inserting at rowIndex + 1 puts the row after the current one: from row 2 it
                ' becomes row 3, with one empty cell per cell of the current row.
                Dim newRow As mshtml.IHTMLTableRow = table.insertRow(row.rowIndex + 1)
                For i As Integer = 1 To row.cells.length
                    newRow.insertCell()
                Next
            Case "deleteRow"
                table.deleteRow(row.rowIndex)
            Case "insertColumn"
                For Each r As mshtml.IHTMLTableRow In table.rows
                    ' Math.Min keeps the index within shorter rows: for cellIndex 3 in a two-cell
                    ' row the cell goes in at index 2, the row's end.
                    r.insertCell(Math.Min(cell.cellIndex + 1, r.cells.length))
                Next
            Case "deleteColumn"
                ' Read once so every row loses the same position, even after the current cell is
                ' gone.
                Dim index As Integer = cell.cellIndex
                For Each r As mshtml.IHTMLTableRow In table.rows
                    If index < r.cells.length Then r.deleteCell(index)
                Next
        End Select
        WebBrowser.Tag = "dirty"
        OnAfterExecute(Me)
    End Sub
End Class
