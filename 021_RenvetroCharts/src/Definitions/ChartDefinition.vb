' Defines the abstract, XML-serializable description of a chart: its title, chart type, series
' orientation, data source range, legend, dimensions, Y-axis format, stacking and combination
' chart types. The XmlInclude attribute lets XmlSerializer read and write ClassicChartDefinition
' instances through this base type. The IDefinition members pass the current instance and a
' workbook to the abstract save, remove and list methods, so each subclass decides how definitions
' are stored in a workbook.
Imports Renvetro.Data
Imports Renvetro.Tables.Definitions
Imports System.Xml.Serialization

Namespace Definitions

	<XmlInclude(GetType(ClassicChartDefinition))> _
	Partial Public MustInherit Class ChartDefinition
		Inherits DataItem
		Implements Renvetro.Tables.Definitions.IDefinition

		Public MustOverride Sub Display(ByVal chartView As IDisplayChart)

		''' <summary>
		''' SaveDefinition and RemoveDefinition pass Me as chartDefinition, so overrides receive the
		''' instance the interface call was made on.
		''' </summary>
		Public MustOverride Sub SaveChartDefinition(ByVal chartDefinition As ChartDefinition, ByVal workbook As Renvetro.Tables.IWorkbook)

		Public MustOverride Sub RemoveChartDefinition(ByVal chartDefinition As ChartDefinition, ByVal workbook As Renvetro.Tables.IWorkbook)

		Public MustOverride Function GetChartDefinitions(ByVal workbook As Renvetro.Tables.IWorkbook) As ChartDefinitions

		Public Sub New()
		End Sub


		Public Function GetPublishXML() As String
			Return Nothing
		End Function

		''' <summary>
		''' Defaults for a new definition are a clustered bar chart in three dimensions with the
		''' legend shown; the other fields start as Nothing or False.
		''' </summary>
		Private _title As String, _titleOriginal As String, _chartType As ChartTypeEnum = ChartTypeEnum.clusterbar, _useDataSeriesInRow As Boolean, _dataSourceRange As String, _useLegend As Boolean = True, _dimensions As ChartDimensionsEnum = ChartDimensionsEnum.three, _yFormat As String, _useStacking As Boolean, _combinationChartTypes As CombinationChartTypes

		<XmlElement("Title")> _
		Public Property Title() As String
			Get
				Return _title
			End Get
			Set(ByVal value As String)
				_title = value
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this value out of the serialized XML, so a deserialized definition has
		''' TitleOriginal set to Nothing.
		''' </summary>
		<XmlIgnore> _
		Public Property TitleOriginal() As String
			Get
				Return _titleOriginal
			End Get
			Set(ByVal value As String)
				_titleOriginal = value
			End Set
		End Property


		''' <summary>
		''' Returns the subclass's ChartDefinitions typed as Object; the runtime type of this
		''' instance selects which override is called.
		''' </summary>
		Public Function GetDefinitions(ByVal workbook As Renvetro.Tables.IWorkbook) As Object Implements Renvetro.Tables.Definitions.IDefinition.GetDefinitions
			Return GetChartDefinitions(workbook)
		End Function

		Public Sub SaveDefinition(ByVal workbook As Renvetro.Tables.IWorkbook) Implements Renvetro.Tables.Definitions.IDefinition.SaveDefinition
			SaveChartDefinition(Me, workbook)
		End Sub

		Public Sub RemoveDefinition(ByVal workbook As Renvetro.Tables.IWorkbook) Implements Renvetro.Tables.Definitions.IDefinition.RemoveDefinition
			RemoveChartDefinition(Me, workbook)
		End Sub

		''' <summary>
		''' Uses a case-insensitive comparison: "true", "True" and "TRUE" give True, while any other
		''' text, including Nothing, "" or "1", gives False.
		''' </summary>
		Public Shared Function StringToBoolean(ByVal sValue As String) As Boolean
			If UCase(sValue) = "TRUE" Then
				Return True
			Else
				Return False
			End If
		End Function

		''' <summary>
		''' Writes lowercase text, which StringToBoolean reads back as the same value, so a value
		''' written and then read keeps its meaning.
		''' </summary>
		Public Shared Function BooleanToString(ByVal value As Boolean) As String
			If value Then
				Return "true"
			Else
				Return "false"
			End If
		End Function

		<XmlElement("ChartType")> _
		Public Property ChartType() As ChartTypeEnum
			Get
				Return _chartType
			End Get
			Set(ByVal value As ChartTypeEnum)
				_chartType = value
			End Set
		End Property

		''' <summary>
		''' Creates the instance on first read, so the getter never returns Nothing; after the
		''' setter is given Nothing, the next read creates a new, empty instance.
		''' </summary>
		Public Property CombinationChartTypes() As CombinationChartTypes
			Get
				If _combinationChartTypes Is Nothing Then _combinationChartTypes = New CombinationChartTypes()
				Return _combinationChartTypes
			End Get
			Set(ByVal value As CombinationChartTypes)
				_combinationChartTypes = value
			End Set
		End Property


		<XmlElement("UseDataSeriesInRow")> _
		Public Property UseDataSeriesInRow() As Boolean
			Get
				Return _useDataSeriesInRow
			End Get
			Set(ByVal value As Boolean)
				_useDataSeriesInRow = value
			End Set
		End Property

		<XmlElement("DataSourceRange")> _
		Public Property DataSourceRange() As String
			Get
				Return _dataSourceRange
			End Get
			Set(ByVal value As String)
				_dataSourceRange = value
			End Set
		End Property

		Public Property UseLegend() As Boolean
			Get
				Return _useLegend
			End Get
			Set(ByVal value As Boolean)
				_useLegend = value
			End Set
		End Property

		<XmlElement("Dimensions")> _
		Public Property Dimensions() As ChartDimensionsEnum
			Get
				Return _dimensions
			End Get
			Set(ByVal value As ChartDimensionsEnum)
				_dimensions = value
			End Set
		End Property

		<XmlElement("YFormat")> _
		Public Property YFormat() As String
			Get
				Return _yFormat
			End Get
			Set(ByVal value As String)
				_yFormat = value
			End Set
		End Property

		Public Property UseStacking() As Boolean
			Get
				Return _useStacking
			End Get
			Set(ByVal value As Boolean)
				_useStacking = value
			End Set
		End Property

	End Class

End Namespace
