Option Explicit On
Option Strict On

Imports Renvetro.Tables
Imports Renvetro.Editor.Windows.Forms

Namespace Windows.Forms
	''' <summary>
	''' Builds the chart editor's context menu: a ContextMenuStrip named "ChartEditorContextMenu"
	''' with chart command items, each made by the shared toolstrip factory. GetDefaultContextMenus
	''' wraps that menu in the list the base factory type exposes.
	''' </summary>
	Public Class ContextMenuFactory
		Inherits Editor.Windows.Forms.ContextMenuFactoryBase

		''' <summary>
		''' The chart's commands, each item's Tag its command ID. Callers can find this menu by
		''' "ChartEditorContextMenu".
		''' </summary>
		Public Function CreateChartEditorContextMenu() As ContextMenuStrip

			' The strip is created before the Try, so it is still returned if adding an item
			' throws, holding whatever items were added before the failure.
			Dim contextMenuStrip As New System.Windows.Forms.ContextMenuStrip
			Try
				With contextMenuStrip
					.Name = "ChartEditorContextMenu"
					' Items show in the order added: Legend and Data Grid, a separator, then the
					' four format and property commands.
					.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("Legend", "legend", "Legend", "Legend"))
					' Data Grid is the only item given an image, passed as an extra argument.
					.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("DataGrid", "dataGrid", "Data Grid", My.Resources.ResourcesChartEditor.DataGrid, "Data Grid"))
					' The separator comes from the framework directly, not the factory, so its Tag
					' stays Nothing.
					.Items.Add(New ToolStripSeparator)
					.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("DefaultFormat", "defaultFormat", "Default Format", "Default Format"))
					.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("CustomFormat", "customFormat", "Custom Format", "Custom Format"))
					.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("CustomProperties", "customProperties", "Properties...", "Custom Chart Properties"))
					.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripMenuItem)("ResetProperties", "resetProperties", "Reset", "Reset Custom Chart Properties"))
				End With

			Catch e As Exception

			End Try

			Return contextMenuStrip
		End Function

		''' <summary>
		''' Each call builds a new menu instance.
		''' </summary>
		Public Overrides Function GetDefaultContextMenus() As System.Collections.Generic.List(Of System.Windows.Forms.ContextMenuStrip)
			Dim contextMenus As New List(Of ContextMenuStrip)

			' The list always holds exactly one menu.
			contextMenus.Add(CreateChartEditorContextMenu())
			Return contextMenus
		End Function
   End Class
End Namespace
