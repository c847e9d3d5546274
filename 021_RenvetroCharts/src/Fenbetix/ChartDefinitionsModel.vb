Imports Renvetro.Tables
Imports Renvetro.Charts.Definitions

Namespace Fenbetix

	''' <summary>
	''' A plan's chart definitions, built from its spreadsheet model by the strategy passed in.
	''' </summary>
	Public Class ChartDefinitionsModel

		Private _spreadsheetModel As ISpreadsheetModel

		Public Sub New(ByVal spreadsheetModel As ISpreadsheetModel)
			_spreadsheetModel = spreadsheetModel
		End Sub

		Public Function GetDefinitions(ByVal strategy As ChartDefinitionsFactory) As ChartDefinitions
			Return strategy.CreateDefinitions(_spreadsheetModel)
		End Function

	End Class

	''' <summary>
	''' Plan charts: the definitions are the rows of the workbook's "Chart Definitions" range.
	''' </summary>
	Public Class FACTChartDefinitionsStrategy
		Inherits ChartDefinitionsFactory
	End Class

End Namespace
