' Builds the chart definitions collection for the current workbook of a spreadsheet model. A new
' ClassicChartDefinition is used only to call GetChartDefinitions, which chooses the
' implementation that reads the workbook.
Imports Renvetro.Tables

Namespace Definitions

	Public Class ChartDefinitionsFactory

		''' <summary>
		''' Overridable, so a derived factory can build the collection in a different way.
		''' </summary>
		Public Overridable Function CreateDefinitions(ByVal spreadsheetModel As Renvetro.Tables.ISpreadsheetModel) As ChartDefinitions
			Dim defs As ChartDefinitions = InitializeChartDefinitionsFromSpreadsheetModel(spreadsheetModel, New ClassicChartDefinition())

			Return defs
		End Function

		Private Function InitializeChartDefinitionsFromSpreadsheetModel(ByVal spreadsheetModel As Renvetro.Tables.ISpreadsheetModel, ByVal chartDefinition As ChartDefinition) As ChartDefinitions

			' Both the model and its current workbook are checked first, and a missing one raises
			' a plain Exception.
			If spreadsheetModel Is Nothing Then Throw New Exception("SpreadsheetModel is nothing")
			If spreadsheetModel.CurrentWorkbook Is Nothing Then Throw New Exception("SpreadsheetModel.CurrentWorkbook is nothing")
			Return chartDefinition.GetChartDefinitions(spreadsheetModel.CurrentWorkbook)
		End Function

	End Class

End Namespace
