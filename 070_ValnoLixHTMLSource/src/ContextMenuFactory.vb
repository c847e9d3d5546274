' Builds the editor's default context menu, a strip with Copy, Cut and Paste items created through
' the base library's item factory, and hands it to the base class as a one-entry list.
#Region " Imports "


Imports System.Windows.Forms
Imports System.ComponentModel
#End Region

#Region " Code "


Public Class ContextMenuFactory
	Inherits Renvetro.Editor.Windows.Forms.ContextMenuFactoryBase
	Private _simpleTextEditor As Boolean = False

	Public Sub New()
	End Sub

	Public Function CreateSimpleTextEditorContextMenu() As ContextMenuStrip
		Dim _menu As New ContextMenuStrip

		' If creating an item throws, the menu is still returned with the items added before the
		' failure.
		Try
			With _menu
				.Name = "TextEditorContextMenu"

				'create the context menu items

				''Edit
				.Items.Add(Renvetro.Editor.Windows.Forms.ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)(
						   "Copy",
						   "copy",
						   "Copy",
						   My.Resources.ResourcesTextEditor.Copy,
						   "Copy"))
				.Items.Add(Renvetro.Editor.Windows.Forms.ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)(
						   "Cut",
						   "cut",
						   "Cut",
						   My.Resources.ResourcesTextEditor.Cut,
						   "Cut"))
				.Items.Add(Renvetro.Editor.Windows.Forms.ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)(
						   "Paste",
						   "paste",
						   "Paste",
						   My.Resources.ResourcesTextEditor.Paste,
						   "Paste"))
			End With

		Catch ex As Exception

		End Try

		For Each _item As ToolStripItem In _menu.Items

			If TypeOf (_item) Is ToolStripMenuItem Then
				' Magenta pixels in each menu item's image are drawn as transparent; other item
				' kinds are left unchanged.
				_item.ImageTransparentColor = Color.Magenta
			End If
		Next

		Return _menu

	End Function

	Public Overrides Function GetDefaultContextMenus() As System.Collections.Generic.List(Of System.Windows.Forms.ContextMenuStrip)
		Dim _result As New List(Of ContextMenuStrip)

		' Each call builds a new menu, so separate callers get separate item instances.
		_result.Add(Me.CreateSimpleTextEditorContextMenu)

		Return _result
	End Function

End Class
#End Region
