Imports Renvetro.Editor.Windows.Forms

Namespace Windows.Forms
    ''' <summary>
    ''' Context menu of the HTML text editor: the simple text editor's Copy, Cut and Paste, then
    ''' Paste Special, the table items and paragraph format. Each item's Tag is its command id.
    ''' </summary>
    Public Class ContextMenuFactory
        Inherits ValnoLix.HTMLSource.ContextMenuFactory

        Public Function CreateTextEditorContextMenu() As ContextMenuStrip
            ' The simple text editor's Copy, Cut and Paste come first, and every item below is
            ' appended after them in this order.
            Dim menu As ContextMenuStrip = CreateSimpleTextEditorContextMenu()

            With menu.Items
                ' The lowercase second argument matches the ids that CommandFactory.CreateCommand
                ' maps. Here "pasteSpecial" becomes a WebBrowserPasteSpecialCommand.
                .Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("PasteSpecial", "pasteSpecial", "Paste Special...", My.Resources.ResourcesTextEditor.Paste, "Paste Special"))
                .Add(New ToolStripSeparator())
                .Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("InsertTable", "insertTable", "Insert Table...", My.Resources.ResourcesTextEditor.InsertTable, "Insert Table"))
                ' Table Properties reuses the InsertTable image. Its id "editTable" maps to the
                ' same WebBrowserInsertTableCommand class as "insertTable", but with True as the
                ' last argument.
                .Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("EditTable", "editTable", "Table Properties...", My.Resources.ResourcesTextEditor.InsertTable, "Table Properties"))

                ' The parent has no Tag; each row and column item runs its own command.
                Dim rowsAndColumns As New ToolStripMenuItem("Rows and Columns")
                rowsAndColumns.Name = "RowsAndColumns"
                ' These four items are built without an image. Their ids all map to one
                ' WebBrowserTableCellCommand class, which receives the id itself.
                rowsAndColumns.DropDownItems.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("InsertRow", "insertRow", "Insert Row", "Insert Row"))
                rowsAndColumns.DropDownItems.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("InsertColumn", "insertColumn", "Insert Column", "Insert Column"))
                rowsAndColumns.DropDownItems.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("DeleteRow", "deleteRow", "Delete Row", "Delete Row"))
                rowsAndColumns.DropDownItems.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("DeleteColumn", "deleteColumn", "Delete Column", "Delete Column"))
                .Add(rowsAndColumns)

                .Add(New ToolStripSeparator())
                ' Paragraph has no image, while Symbol uses SymbolHS.
                .Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("FormatParagraph", "formatParagraph", "Paragraph...", "Paragraph"))
                .Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("InsertSymbol", "insertSymbol", "Symbol...", My.Resources.ResourcesTextEditor.SymbolHS, "Insert Symbol"))
            End With

            ' Only the top-level items are walked, so the Rows and Columns drop-down items keep
            ' their default transparent colour. The TypeOf check skips the separators.
            For Each item As ToolStripItem In menu.Items
                If TypeOf item Is ToolStripMenuItem Then
                    item.ImageTransparentColor = Color.Magenta
                End If
            Next

            Return menu
        End Function

        ''' <summary>
        ''' A new menu is built on each call, so menus returned by separate calls share no items.
        ''' </summary>
        Public Overrides Function GetDefaultContextMenus() As List(Of ContextMenuStrip)
            Dim result As New List(Of ContextMenuStrip)
            result.Add(CreateTextEditorContextMenu())
            Return result
        End Function
    End Class
End Namespace
