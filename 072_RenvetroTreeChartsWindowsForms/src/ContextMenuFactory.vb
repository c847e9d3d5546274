' Builds the tree chart editor's context menu and offers it as the default menu set through the
' ContextMenuFactoryBase override. Each item is made by CreateToolStripItem, and its images come
' from the editor's resources. The second argument of each item is one of the IDs that
' TreeviewCommand dispatches on.
Imports Renvetro.Editor.Windows.Forms
Imports Renvetro.Editor.Windows.Forms.ToolstripMenuItemFactory
Imports Renvetro.TreeCharts.Windows.Forms.My.Resources.ResourcesTreeChartEditor

Public Class ContextMenuFactory
    Inherits ContextMenuFactoryBase

    ''' <summary>
    ''' The order is fixed: rename, a separator, insert and delete, a separator, then promote,
    ''' demote, move down and move up. Any exception is swallowed, so the caller still gets a strip,
    ''' possibly holding only the items added before the failure.
    ''' </summary>
    Public Function CreateChartEditorContextMenu() As ContextMenuStrip
        Dim ContextMenuStrip1 As New System.Windows.Forms.ContextMenuStrip()
        Dim item As ToolStripItem
        Try
            With ContextMenuStrip1
                .Name = "TreeChartEditorContextMenu"
                .Items.Add(CreateToolStripItem(Of System.Windows.Forms.ToolStripMenuItem)( _
                    "Rename", _
                    "rename", _
                    "Rename", _
                    My.Resources.ResourcesTreeChartEditor.rename, _
                    "Rename..."))
                .Items.Add(New System.Windows.Forms.ToolStripSeparator())
                .Items.Add(CreateToolStripItem(Of System.Windows.Forms.ToolStripMenuItem)( _
                    "Insert", _
                    "insertName", _
                    "Insert", _
                    insert, _
                    "Insert name..."))
                .Items.Add(CreateToolStripItem(Of System.Windows.Forms.ToolStripMenuItem)( _
                    "Delete", _
                    "delete", _
                    "Delete", _
                    delete, _
                    "Delete"))
                .Items.Add(New System.Windows.Forms.ToolStripSeparator())
                ' The item names MoveLeft and MoveRight carry the promote and demote IDs, which
                ' matches TreeviewCommand, where promote runs MoveLeft and demote runs MoveRight.
                .Items.Add(CreateToolStripItem(Of System.Windows.Forms.ToolStripMenuItem)( _
                    "MoveLeft", _
                    "promote", _
                    "Promote", _
                    moveleft, _
                    "Promote"))
                .Items.Add(CreateToolStripItem(Of System.Windows.Forms.ToolStripMenuItem)( _
                    "MoveRight", _
                    "demote", _
                    "Demote", _
                    moveright, _
                    "Demote"))
                .Items.Add(CreateToolStripItem(Of System.Windows.Forms.ToolStripMenuItem)( _
                    "MoveDown", _
                    "moveDown", _
                    "Move down", _
                    movedown, _
                    "Move down"))
                .Items.Add(CreateToolStripItem(Of System.Windows.Forms.ToolStripMenuItem)( _
                    "MoveUp", _
                    "moveUp", _
                    "Move up", _
                    moveup, _
                    "Move up"))
            End With
            ' Magenta pixels in the menu item images are drawn transparent. Separators are left
            ' alone because only ToolStripMenuItem entries are changed.
            For Each item In ContextMenuStrip1.Items
                If TypeOf item Is System.Windows.Forms.ToolStripMenuItem Then
                    item.ImageTransparentColor = System.Drawing.Color.Magenta
                End If
            Next
        Catch ex As Exception
            'do nothing
        End Try
        Return ContextMenuStrip1
    End Function

    ''' <summary>
    ''' Returns a list holding one freshly built strip, so each call yields new menu objects.
    ''' </summary>
    Public Overrides Function GetDefaultContextMenus() As System.Collections.Generic.List(Of System.Windows.Forms.ContextMenuStrip)
        Dim list As New List(Of ContextMenuStrip)
        list.Add(CreateChartEditorContextMenu())
        Return list
    End Function
End Class
