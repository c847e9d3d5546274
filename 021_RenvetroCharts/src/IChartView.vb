Imports System.Drawing
Imports Renvetro.Tables
Imports Renvetro.Data
Imports Renvetro.Editor
Imports Renvetro.Charts.Definitions

''' <summary>
''' ChartFormatXML stores explicit strings, but CombinationChartTypes stores enum names.
''' Renaming a member changes how stored combination types are read.
''' </summary>
Public Enum ChartTypeEnum
	clusterbar
	line
	pie
	gantt
	bubble
	area
	combination
End Enum

''' <summary>
''' Only two is stored as "2", and every other value is stored as "3". On reading, any text
''' other than "2" becomes three.
''' </summary>
Public Enum ChartDimensionsEnum
	two
	three
End Enum

''' <summary>
''' This joins the editor view with the display calls, and adds the format properties that
''' ChartFormatXML stores.
''' </summary>
Public Interface IChartView
	Inherits IEditorView
	Inherits IDisplayChart

	Event ClearCustomFormat(ByVal sender As Object, ByVal e As EventArgs)
	Sub OnClearCustomFormat(ByVal sender As Object, ByVal e As EventArgs)

	Property ChartType() As ChartTypeEnum
	Property UseLegend() As Boolean
	Property UseDataSeriesInRow() As Boolean
	Property YFormat() As String
	Property UseStacking() As Boolean 'style
	Property RangeDataSource() As ITableRange
	Property Title() As String
	Property UseDataGrid() As Boolean

	''' <summary>
	''' When Use3D = false, use 2dimensional view
	''' </summary>
	Property Use3D() As Boolean

	Property ChartColors() As Double

	''' <summary>
	''' Font to use for the labels on the x-axis
	''' </summary>
	Property XLabelsFont() As Font

	''' <summary>
	''' Font to use for the labels on the y-axis
	''' </summary>
	Property YLabelsFont() As Font

	''' <summary>
	''' Font to use for the chart title
	''' </summary>
	Property TitleFont() As Font

	''' <summary>
	''' Font to use for the legend items
	''' </summary>
	Property LegendFont() As Font

	''' <summary>
	''' Gets or sets the default currency symbol for the chart
	''' </summary>
	Property CurrencySymbol() As String

	ReadOnly Property InternalImplementationObject() As Object

	Property IsTitleVisible() As Boolean

	''' <summary>
	''' The stored dimensions value, the same setting as Use3D.
	''' </summary>
	Property Dimensions() As ChartDimensionsEnum

	''' <summary>
	''' Panel that holds a long title above the chart.
	''' </summary>
	ReadOnly Property LongTitlePanel() As Panel

End Interface

Public Interface IDisplayChart

	''' <summary>
	''' When title is Nothing, no separate title is passed alongside the definition.
	''' </summary>
	Overloads Sub Display(ByVal chartDefinition As ChartDefinition, _
	ByVal rangeDataSource As RangeItem, Optional ByVal title As String = Nothing)

	''' <summary>
	''' This is the same as the overload above, but it also takes a custom format string.
	''' </summary>
	Overloads Sub Display(ByVal customFormat As String, ByVal chartDefinition As ChartDefinition, _
	ByVal rangeDataSource As RangeItem, Optional ByVal title As String = Nothing)

	Sub Clear()

	''' <summary>
	''' Responsible for connecting calls into the spreadsheet model while loading data and collecting data changes
	''' </summary>
	Property SpreadsheetModel() As ISpreadsheetModel

	''' <summary>
	''' Checked if Custom Format (more property toolbuttons) is activated
	''' </summary>
	Property UseCustomFormat() As Boolean

	''' <summary>
	''' Property formatState.Custom format
	''' </summary>
	Property CustomFormat() As String

	Sub Reset()

	Property CustomToolbarIsVisible() As Boolean

End Interface

''' <summary>
''' This renders a chart to an image blob in the given image format.
''' </summary>
Public Interface IPublishChart

	''' <summary>
	''' Returns a image array.
	''' </summary>
	Function Create() As BlobItem

	Property ImageFormat() As System.Drawing.Imaging.ImageFormat

	Property CurrencySymbol() As String

End Interface
