Imports System
Imports System.Web

''' <summary>
''' Lists the chart kinds a TreeChartModel can take; Organizational is the model's default.
''' </summary>
Public Enum TreeChartType
	Organizational
	StrategyPyramid
End Enum
