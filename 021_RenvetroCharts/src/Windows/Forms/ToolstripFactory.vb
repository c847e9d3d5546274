' Builds the chart editor's toolbars: a format toolbar with legend, data grid, format mode and
' reset items, and, when given a binding list, a navigation toolbar extended with Properties and
' Notes buttons. The format toolbar is either a new strip or one supplied to the constructor, and
' in the second case the items are appended to it.
Imports Renvetro.Data
Imports Renvetro.Editor.Windows.Forms
Imports Renvetro.Views

Namespace Windows.Forms

	Public Class ToolstripFactory
		Inherits ToolStripFactoryBase

		Private _existingToolstripFormat As ToolStrip

		''' <summary>
		''' Items are added to this strip rather than a new one, and each CreateFormatToolStrip call
		''' appends the full set again.
		''' </summary>
		Public Sub New(ByVal existingToolstripFormat As ToolStrip)
			_existingToolstripFormat = existingToolstripFormat
		End Sub

		Public Sub New()

		End Sub

		Public Overrides Function GetDefaultToolStrips() As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip)

			Dim ToolStripFormat As ToolStrip = Nothing
			Dim ToolStripNavigate As ToolStrip = Nothing

			' Without a binding list, only the format toolbar is returned.
			Dim toolstrips As New List(Of ToolStrip)
			toolstrips.Add(CreateFormatToolStrip())

			Return toolstrips
		End Function

		''' <summary>
		''' Returns the format toolbar first, then the navigation toolbar built by the base class.
		''' </summary>
		Public Overrides Function GetDefaultToolStrips(ByVal list As System.ComponentModel.IBindingList, ByVal navigationCaption As String, ByVal displayMember As String, ByVal valueMember As String) As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip)

			Dim toolstrips As New List(Of ToolStrip)

			toolstrips.Add(CreateFormatToolStrip())

			Dim toolstripNavigate As ToolStrip = CreateNavigationToolStrip(list, navigationCaption, displayMember, valueMember)
			toolstrips.Add(toolstripNavigate)

			' Properties and Notes go after whatever items the base class placed on the navigation
			' strip; their keys are not among the IDs CommandFactory.CreateDefaultCollection
			' builds.
			toolstripNavigate.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Properties", "properties", My.Resources.ResourcesChartEditor.Properties, "Chart Properties"))
			toolstripNavigate.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Notes", "notes", My.Resources.ResourcesChartEditor.Note, "Chart Notes"))

			Return toolstrips
		End Function

		Public Function CreateFormatToolStrip() As ToolStrip
			Dim toolstrip As ToolStrip

			' A new strip gets the name FormatToolStrip; a supplied strip keeps its own name and
			' existing items.
			If _existingToolstripFormat Is Nothing Then
				toolstrip = New ToolStrip
				toolstrip.Name = "FormatToolStrip"
			Else
				toolstrip = _existingToolstripFormat
			End If

			' The keys legend, dataGrid, defaultFormat, customFormat and resetProperties match command IDs
			' built by CommandFactory.CreateDefaultCollection.
			toolstrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Legend", "legend", "Legend", "Legend"))
			toolstrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("dataGrid", "dataGrid", My.Resources.ResourcesChartEditor.DataGrid, "Data Grid"))
			toolstrip.Items.Add(New ToolStripSeparator)
			' The two format modes are radio-style menu items, set off by separators from the
			' buttons before and after them.
			toolstrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripRadioButtonMenuItem("DefaultFormat", "defaultFormat", "   Default Format", "Default Format"))
			toolstrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripRadioButtonMenuItem("CustomFormat", "customFormat", "   Custom Format", "Custom Format"))
			toolstrip.Items.Add(New ToolStripSeparator)
			toolstrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("ResetProperties", "resetProperties", "Reset", "Reset Custom Chart Properties"))
			Return toolstrip

		End Function

	End Class
End Namespace
