Imports Renvetro.Editor.Windows.Forms
Imports System.Drawing
Imports System.Windows.Forms

Namespace Windows.Forms

    ''' <summary>
    ''' Builds the table editor's right-click menu. Each call creates a new ContextMenuStrip, so the
    ''' caller owns the instance it gets.
    ''' </summary>
    Public Class ContextMenuFactory
        Inherits ContextMenuFactoryBase

        ''' <summary>
        ''' Entries are added in the order they appear on screen, with separators splitting them
        ''' into groups. In a full build the menu holds 33 top-level items, 8 of them separators, so
        ''' 25 are ToolStripMenuItems.
        ''' </summary>
        Public Function CreateTableEditorContextMenu() As ContextMenuStrip
            ' A new strip is created on every call and is not kept or disposed here. Disposing it
            ' is up to whoever receives it.
            Dim cms As New ContextMenuStrip
            ' Items are added one at a time inside the Try. If a factory call or resource lookup
            ' throws, the items already added stay and the partial menu is still returned, never
            ' Nothing.
            Try
                With cms
                    ' Name is set before any item is added, so a partial menu still carries it.
                    .Name = "TableEditorContextMenu"
                    ' Entries without an icon use the four-string overload. Entries with an icon
                    ' pass a ResourcesTableEditor image just before the last string.
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("fillRight", "fillRight", "Fill Right", "Fill Right"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("fillDown", "fillDown", "Fill Down", "Fill Down"))
                    .Items.Add(New ToolStripSeparator)
                    ' The resource image is read before Add runs. If reading Undo throws, the menu
                    ' stops at Fill Right, Fill Down and one separator, which is 3 items, and
                    ' every entry from Undo onward is missing.
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("undo", "undo", "Undo", My.Resources.ResourcesTableEditor.Undo, "Undo"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("redo", "redo", "Redo", My.Resources.ResourcesTableEditor.Redo, "Redo"))
                    .Items.Add(New ToolStripSeparator)
                    ' Copy, Cut and Paste pass a capitalized first string and a lowercase second
                    ' one. Every other entry passes the same string twice, so any lookup by these
                    ' strings must use the case written here.
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("Copy", "copy", "Copy", My.Resources.ResourcesTableEditor.Copy, "Copy"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("Cut", "cut", "Cut", My.Resources.ResourcesTableEditor.Cut, "Cut"))

                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("Paste", "paste", "Paste", My.Resources.ResourcesTableEditor.Paste, "Paste"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("pasteSpecial", "pasteSpecial", "Paste Special...", "Paste Special"))
                    .Items.Add(New ToolStripSeparator)
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("formatCells", "formatCells", "Format Cells...", "Format Cells"))
                    .Items.Add(New ToolStripSeparator)
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("forecaster", "forecaster", "Forecaster...", "Forecaster"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("goto", "goto", "GoTo...", "GoTo"))
                    .Items.Add(New ToolStripSeparator)
                    ' Formula Reset related
                    Dim formulaReset_SubMenuItem As ToolStripMenuItem
                    ' The submenu is attached to cms only after its three children are built and
                    ' added. If building a child throws, no Formula Reset entry reaches the menu
                    ' at all, not even an empty one.
                    formulaReset_SubMenuItem = ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("formulaResetSubmenu", "formulaResetSubmenu", "Formula Reset", "Formula Reset")
                    Dim formulaReset_Cell As ToolStripMenuItem
                    formulaReset_Cell = ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("formulaResetCell", "formulaResetCell", "Current Cell", "Formula reset current cell")
                    Dim formulaReset_Row As ToolStripMenuItem
                    formulaReset_Row = ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("formulaResetRow", "formulaResetRow", "Current Row", "Formula reset current row")
                    Dim formulaReset_Table As ToolStripMenuItem
                    formulaReset_Table = ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("formulaResetTable", "formulaResetTable", "Table", "Formula reset table")
                    ' The three formula reset entries live only in the submenu's DropDownItems.
                    ' They are not in cms.Items.
                    formulaReset_SubMenuItem.DropDownItems.AddRange(New ToolStripMenuItem() {formulaReset_Cell, formulaReset_Row, formulaReset_Table})
                    ' The submenu is added after its DropDownItems is filled. It is the only
                    ' top-level entry with children.
                    .Items.Add(formulaReset_SubMenuItem)
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("formulaBackstep", "formulaBackstep", "Formula Backstep...", "Formula Backstep"))
                    .Items.Add(New ToolStripSeparator)
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("insertRows", "insertRows", "Insert Rows", "Insert Rows"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("deleteRows", "deleteRows", "Delete Rows", "Delete Rows"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("insertColumns", "insertColumns", "Insert Columns", "Insert Columns"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("deleteColumns", "deleteColumns", "Delete Columns", "Delete Columns"))
                    .Items.Add(New ToolStripSeparator)
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("rowHide", "rowHide", "Hide Rows", "Hide Rows"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("rowUnhide", "rowUnhide", "Unhide Rows", "Unhide Rows"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("columnHide", "columnHide", "Hide Columns", "Hide Columns"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("columnUnhide", "columnUnhide", "Unhide Columns", "Unhide Columns"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("columnWidth", "columnWidth", "Column Width...", "Column Width"))
                    .Items.Add(New ToolStripSeparator)
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("setPrintArea", "setPrintArea", "Set Print Area", "Set Print Area"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("showPrintArea", "showPrintArea", "Show Print Area", "Show Print Area"))
                    .Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("clearPrintArea", "clearPrintArea", "Clear Print Area", "Clear Print Area"))
                End With
            Catch ex As Exception
            End Try
            ' Only top-level items are visited, so the submenu entries keep their own
            ' ImageTransparentColor. The type check skips separators.
            For Each item As ToolStripItem In cms.Items
                ' Applies to the 25 ToolStripMenuItems of a full build, or fewer if building
                ' stopped early. That includes entries built without an image, where the setting
                ' has no visible effect.
                If TypeOf item Is ToolStripMenuItem Then
                    ' Magenta pixels in item images are drawn as transparent.
                    item.ImageTransparentColor = Color.Magenta
                End If
            Next

            ' Returned whether or not the Try finished, because the Catch swallows the exception
            ' without logging or rethrowing.
            Return cms
        End Function

        ''' <summary>
        ''' Returns a one-element list with a newly built menu on every call.
        ''' </summary>
        Public Overrides Function GetDefaultContextMenus() As List(Of System.Windows.Forms.ContextMenuStrip)
            Dim contextMenus As New List(Of ContextMenuStrip)
            ' CreateTableEditorContextMenu handles exceptions from item building itself, so this
            ' Add gets a menu even when some items failed. Calling twice yields two lists with two
            ' distinct strips.
            contextMenus.Add(CreateTableEditorContextMenu)
            Return contextMenus
        End Function

    End Class

End Namespace
