Option Explicit On
Option Strict On

Imports Renvetro.Tables
Imports Renvetro.Editor.Windows.Forms

Namespace Windows.Forms
	Public Class ContextMenuFactory
		Inherits Editor.Windows.Forms.ContextMenuFactoryBase

		''' <summary>
		''' Only the name is set and no items are added. Callers can find this menu by
		''' "ChartEditorContextMenu".
		''' </summary>
		Public Function CreateChartEditorContextMenu() As ContextMenuStrip

			Dim contextMenuStrip As New System.Windows.Forms.ContextMenuStrip
			Try
				With contextMenuStrip
					.Name = "ChartEditorContextMenu"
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

			contextMenus.Add(CreateChartEditorContextMenu())
			Return contextMenus
		End Function
   End Class
End Namespace
