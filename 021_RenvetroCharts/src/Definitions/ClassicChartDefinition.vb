' Loads classic chart definitions from the rows of the workbook's Chart Definitions range, writes
' a definition's title and ID back to its row, and round-trips chart format settings through a
' small XML string. GetChartDefinitions builds one definition per data row and hands column 5 to
' ChartFormatXML.Parse. GenerateAlternateViews then links definitions that share a group ID
' through one shared collection. SaveChartDefinition finds the cells to overwrite from the row
' position recorded while loading, so the range must keep its row order between load and save. The
' nested XML classes swallow parse errors and keep whatever properties were set before the
' failure.
Imports Renvetro.Tables
Imports Renvetro.Data
Imports Renvetro.Views.AlternateViews
Imports System.Xml.Serialization

Namespace Definitions

	''' <summary>
	''' Also acts as an alternate view: the IAlternateView ID forwards to the inherited ID, and Text
	''' and AlernateViewGroupID come from columns 7 and 6 of the definition's row.
	''' </summary>
	Public Class ClassicChartDefinition
		Inherits ChartDefinition
		Implements IAlternateView

		''' <summary>
		''' Members without explicit values follow the previous one, so tbNotDefined is 0, tbActual
		''' 2 and tbVariance 3. These numbers are what BuilderXML writes into its pavNumber element,
		''' for example tbPlannedYear2 as 100.
		''' </summary>
		Public Enum ChartDataEnum
			tbNotDefined
			tbPlanned = 1
			tbActual
			tbVariance
			tbPlannedYear2 = 100
		End Enum

		Public Overloads Overrides Sub Display(ByVal chartView As IDisplayChart)
		End Sub

		Public Overloads Overrides Function GetChartDefinitions( _
		ByVal workbook As IWorkbook) _
		As Definitions.ChartDefinitions

			Dim ChartDefinitions As New ChartDefinitions
			Dim ChartDefinition As ClassicChartDefinition = Nothing
			' The first row of the range is its header and is skipped.
			Dim NotHeaderRow As Boolean = True
			' Starts at -1 and is bumped for every row, header included, so the first data row
			' gets 1. This is the row offset SaveChartDefinition passes back to the workbook.
			Dim RowIndex As Int64 = -1

			Dim Range As ITableRange = workbook.GetRangeItem( _
			"Chart Definitions", False)

			For Each Row As IRow In Range.Rows

				RowIndex += 1
				With Row
					If NotHeaderRow Then
						NotHeaderRow = False
					Else
						' A row that throws anywhere before the Add is dropped silently, so one
						' malformed row does not stop the rest from loading. By then its
						' UpdateDataItem handler has already been attached.
						Try

							ChartDefinition = New ClassicChartDefinition

							' Lets changes raised by the definition reach the workbook that loaded
							' it.
							AddHandler ChartDefinition.UpdateDataItem, AddressOf workbook.NotifyUpdateDataItem
							ChartDefinition.Title = .Cells.Item(0).Value
							' Title and TitleOriginal both start from column 0; only Title is
							' written back by SaveChartDefinition.
							ChartDefinition.TitleOriginal = .Cells.Item(0).Value
							ChartDefinition.ID = .Cells.Item(2).Value
							ChartDefinition.DataSourceRange = .Cells.Item(4).Value

							' Column 5 holds the chart format XML; an empty or missing cell leaves
							' the format properties unchanged.
							ChartFormatXML.Parse(.Cells.Item(5).Value, ChartDefinition)

							ChartDefinition.AlernateViewGroupID = .Cells.Item(6).Value
							ChartDefinition.Text = .Cells.Item(7).Value
							ChartDefinition.RowIndex = RowIndex
							ChartDefinitions.Add(ChartDefinition)
						Catch e As Exception

						End Try
					End If
				End With
			Next

			' Grouping runs after every row is read, so members of a group are joined regardless
			' of their row order.
			Return GenerateAlternateViews(ChartDefinitions)
		End Function

		''' <summary>
		''' Builds one shared ChartDefinitions per group ID and points each member's AlternateViews
		''' at it. For example, definitions with groups A, A and B and non-empty Text yield two
		''' collections, and the A one holds both A definitions. The input collection is returned in
		''' its original order. Definitions without a group ID or with empty Text are left out of
		''' every group.
		''' </summary>
		Private Function GenerateAlternateViews(ByVal chartDefinitions As ChartDefinitions) As ChartDefinitions

			Dim Views As New Dictionary(Of String, ChartDefinitions)

			' Every item must be a ClassicChartDefinition, otherwise the loop's cast throws.
			For Each ChartDefinition As ClassicChartDefinition In chartDefinitions
				If ChartDefinition.AlernateViewGroupID IsNot Nothing Then
					If ChartDefinition.Text <> "" Then

						Dim aAlternateViewCollection As IAlternateViewCollection

						If Views.ContainsKey(ChartDefinition.AlernateViewGroupID) Then
							aAlternateViewCollection = Views.Item(ChartDefinition.AlernateViewGroupID)
						Else
							aAlternateViewCollection = New ChartDefinitions
							aAlternateViewCollection.AlernateViewGroupID = ChartDefinition.AlernateViewGroupID
							Views.Add(aAlternateViewCollection.AlernateViewGroupID, aAlternateViewCollection)
						End If

						aAlternateViewCollection.Add(ChartDefinition)
						ChartDefinition.AlternateViews = aAlternateViewCollection
					End If
				End If
			Next

			Return chartDefinitions
		End Function

		''' <summary>
		''' Writes only the title (column 0) and the ID (column 2) back to the row recorded at load
		''' time; other properties are not persisted here. The cast requires a
		''' ClassicChartDefinition.
		''' </summary>
		Public Overloads Overrides Sub SaveChartDefinition( _
		ByVal chartDefinition As ChartDefinition, _
		ByVal workbook As IWorkbook)

			Dim cd As ClassicChartDefinition = chartDefinition

			' Each cell is fetched, changed and saved at the same row and column, so the RangeItem
			' and its target cell agree.
			Dim rangeItem As RangeItem = workbook.GetRangeItem("Chart Definitions", cd.RowIndex, 0, False)
			rangeItem.Value = cd.Title
			workbook.SaveRangeItem(rangeItem, cd.RowIndex, 0)

			rangeItem = workbook.GetRangeItem("Chart Definitions", cd.RowIndex, 2, False)
			rangeItem.Value = cd.ID
			workbook.SaveRangeItem(rangeItem, cd.RowIndex, 2)
		End Sub

		''' <summary>
		''' Row offset within the Chart Definitions range, counting the header row as 0.
		''' </summary>
		Private _rowIndex As Int64

		Public Property RowIndex() As Int64
			Get
				Return _rowIndex
			End Get
			Set(ByVal value As Int64)
				_rowIndex = value
			End Set
		End Property

		Private _pavObject As Boolean = False

		<XmlElement("PAVObject")> _
		Public Property PAVObject() As Boolean
			Get
				Return _pavObject
			End Get
			Set(ByVal value As Boolean)
				_pavObject = value
			End Set
		End Property

		''' <summary>
		''' Stays tbPlanned unless builder XML sets it; DeterminePAVProperties changes it only when
		''' PAVObject ends up True.
		''' </summary>
		Private _pavNumber As ChartDataEnum = ChartDataEnum.tbPlanned

		<XmlElement("PAVNumber")> _
		Public Property PAVNumber() As ChartDataEnum
			Get
				Return _pavNumber
			End Get
			Set(ByVal value As ChartDataEnum)
				_pavNumber = value
			End Set
		End Property

		Private _groupID As String

		<XmlAttribute("GroupID")> _
		Public Property GroupID() As String
			Get
				Return _groupID
			End Get
			Set(ByVal value As String)
				_groupID = value
			End Set
		End Property

		Public Overloads Overrides Sub RemoveChartDefinition(ByVal chartDefinition As ChartDefinition, ByVal workbook As IWorkbook)
		End Sub

		Private _alternateViewGroupID As String

		Public Property AlernateViewGroupID() As String Implements Views.AlternateViews.IAlternateView.AlernateViewGroupID
			Get
				Return _alternateViewGroupID
			End Get
			Set(ByVal value As String)
				_alternateViewGroupID = value
			End Set
		End Property

		Private _alternateViews As IAlternateViewCollection
		Public Property AlternateViews() As IAlternateViewCollection Implements Views.AlternateViews.IAlternateView.AlternateViews
			Get
				Return _alternateViews
			End Get
			Set(ByVal value As IAlternateViewCollection)
				_alternateViews = value
			End Set
		End Property

		''' <summary>
		''' Private interface implementation that forwards to the inherited ID, so code working
		''' through IAlternateView reads and changes the same identifier as the definition.
		''' </summary>
		Private Property IAlternateView_ID() As String Implements Views.AlternateViews.IAlternateView.ID
			Get
				Return ID
			End Get
			Set(ByVal value As String)
				ID = value
			End Set
		End Property

		Private _alternateViewText As String

		Public Property Text() As String Implements Views.AlternateViews.IAlternateView.Text
			Get
				Return _alternateViewText
			End Get
			Set(ByVal value As String)
				_alternateViewText = value
			End Set
		End Property

		''' <summary>
		''' Reads and writes the builder settings PAVObject, PAVNumber and GroupID as a builderDef
		''' XML string. An empty string falls back to deriving the PAV settings from the
		''' definition's ID.
		''' </summary>
		Private Class BuilderXML
			Public Overloads Shared Function Serialize(ByVal chartDefinition As ClassicChartDefinition) As String
				' Values are concatenated as text: the Boolean renders as True or False and the
				' enum as its number, which is the form Parse reads back with StringToBoolean and
				' Val.
				Dim FormatXML As String = "<builderDef>"
				FormatXML &= "<pavObject>" & chartDefinition.PAVObject & "</pavObject>"
				FormatXML &= "<pavNumber>" & chartDefinition.PAVNumber & "</pavNumber>"
				FormatXML &= "<groupID>" & chartDefinition.GroupID & "</groupID>"
				FormatXML &= "</builderDef>"
				Return FormatXML
			End Function

			Public Overloads Shared Sub Parse( _
			ByVal builderFormatXML As String, _
			ByVal ChartDefinition As ClassicChartDefinition, _
			ByVal ChartDefinitions As ChartDefinitions)

				' VB string comparison treats a missing string as empty, so both cases infer the
				' settings from the ID and the other loaded definitions.
				If builderFormatXML = "" Then
					DeterminePAVProperties(ChartDefinition, ChartDefinitions)
					Return
				End If

				Dim Doc As New System.Xml.XmlDocument
				' Stops the document from resolving external resources it references.
				Doc.XmlResolver = Nothing
				' Any exception, such as a missing builderDef root or a non-element child, ends
				' parsing silently and keeps the properties set so far.
				Try
					Doc.LoadXml(builderFormatXML)

					Dim RootElement As Xml.XmlElement = CType(Doc.SelectSingleNode("/builderDef"), Xml.XmlElement)

					For Each Element As Xml.XmlElement In RootElement.ChildNodes
						Select Case Element.Name
							Case "pavObject"
								ChartDefinition.PAVObject = ChartDefinition.StringToBoolean(Element.InnerText)
							Case "pavNumber"
								' Val stops at the first non-numeric character and yields 0 for
								' text with no leading number, which maps to tbNotDefined; for
								' example, 3 gives tbVariance.
								ChartDefinition.PAVNumber = Val(Element.InnerText)
							Case "groupID"
								ChartDefinition.GroupID = Element.InnerText
						End Select
					Next
				Catch e As Exception

				End Try
			End Sub

			''' <summary>
			''' Treats the third character of the ID as a type flag and the second as the data kind.
			''' </summary>
			Private Shared Sub DeterminePAVProperties( _
			ByVal ChartDefinition As ClassicChartDefinition, _
			ByVal ChartDefinitions As ChartDefinitions)

				Dim definitionID As String = ChartDefinition.ID

				' Substring is zero-based, so this reads the third character; an ID that is
				' missing or shorter than three characters throws here, and nothing in this method
				' catches it.
				Dim XType As String = definitionID.Substring(2, 1)
				If XType = "0" Then
					' The Mid statement is one-based and overwrites the second character in place.
					' For ID P00X, P40X is probed first and then P20X, and PAVObject is True when
					' ChartDefinitions.Contains reports either one.
					Dim probeID As String = definitionID
					Mid(probeID, 2, 1) = "4"
					If ChartDefinitions.Contains(probeID) Then
						ChartDefinition.PAVObject = True
					Else
						Mid(probeID, 2, 1) = "2"
						ChartDefinition.PAVObject = ChartDefinitions.Contains(probeID)
					End If
				Else
					' Any other third character marks the definition as a PAV object without
					' probing.
					ChartDefinition.PAVObject = True
				End If

				If ChartDefinition.PAVObject Then

					' The second character picks the data kind: 1 actual, 2 variance, 4 planned
					' year 2, and anything else planned. When PAVObject is False, PAVNumber keeps
					' its current value.
					Select Case Mid(ChartDefinition.ID, 2, 1)
						Case "1"
							ChartDefinition.PAVNumber = ChartDataEnum.tbActual
						Case "2"
							ChartDefinition.PAVNumber = ChartDataEnum.tbVariance
						Case "4"
							ChartDefinition.PAVNumber = ChartDataEnum.tbPlannedYear2
						Case Else
							ChartDefinition.PAVNumber = ChartDataEnum.tbPlanned
					End Select
				End If
			End Sub
		End Class

		''' <summary>
		''' Converts the format settings to and from the chartformat XML string stored in column 5
		''' of the row; each element written by Serialize has a matching case in Parse.
		''' </summary>
		Public Class ChartFormatXML

			Public Shared Overloads Function Serialize(ByVal chartDefinition As ClassicChartDefinition) As String
				Dim FormatXML As String = "<chartformat>"
				FormatXML &= "<legend>" & chartDefinition.UseLegend & "</legend>"
				' An unmapped chart type serializes as an empty element, which Parse reads back as
				' clusterbar.
				FormatXML &= "<type>" & SerializeChartTypeValue(chartDefinition.ChartType) & "</type>"

				' Combination types are appended only when there is at least one, so Parse leaves
				' CombinationChartTypes untouched for charts without them.
				If chartDefinition.CombinationChartTypes IsNot Nothing Then
					If chartDefinition.CombinationChartTypes.Items.Count > 0 Then
						Dim XMLHelper As New XMLSerializerHelper(Of CombinationChartTypes)
						XMLHelper.TargetObject = chartDefinition.CombinationChartTypes
						FormatXML &= XMLHelper.Serialize
					End If
				End If

				FormatXML &= "<dimensions>" & SerializeChartDimensionsValue(chartDefinition.Dimensions) & "</dimensions>"
				FormatXML &= "<style>" & SerializeChartUseStackingValue(chartDefinition.UseStacking) & "</style>"
				' Escaping keeps characters such as < and & in a number format from breaking the
				' XML.
				FormatXML &= "<yformat>" & System.Security.SecurityElement.Escape(chartDefinition.YFormat) & "</yformat>"
				FormatXML &= "<typerows>" & ChartDefinition.BooleanToString(chartDefinition.UseDataSeriesInRow) & "</typerows>"
				FormatXML &= "</chartformat>"

				Return FormatXML
			End Function

			Private Overloads Shared Function SerializeChartUseStackingValue( _
			ByVal useStacking As Boolean) As String

				' Stacked charts are stored as 2 and unstacked ones as 1; Parse treats any value
				' other than 1 as stacked.
				Select Case useStacking
					Case True
						Return "2"
					Case Else
						Return "1"
				End Select
			End Function

			Private Overloads Shared Function SerializeChartTypeValue( _
			ByVal chartType As ChartTypeEnum) As String

				Select Case chartType

					Case ChartTypeEnum.clusterbar
						Return "clusterbar"
					Case ChartTypeEnum.gantt
						Return "gantt"
					Case ChartTypeEnum.line
						Return "line"
					Case ChartTypeEnum.pie
						Return "pie"
					Case ChartTypeEnum.bubble
						Return "bubble"
					Case ChartTypeEnum.area
						Return "area"
					Case ChartTypeEnum.combination
						Return "combination"
				End Select

				' Reached only for values outside the mapped members; the caller then writes an
				' empty element.
				Return Nothing
			End Function

			Private Overloads Shared Function SerializeChartDimensionsValue( _
			ByVal chartDimensions As ChartDimensionsEnum) As String

				Select Case chartDimensions

					Case ChartDimensionsEnum.two
						Return "2"
					Case Else
						Return "3"
				End Select
			End Function

			Public Overloads Shared Sub Parse( _
			ByVal chartFormatXML As String, _
			ByVal ChartDefinition As ClassicChartDefinition)

				' Only a missing string returns early; an empty one fails in LoadXml and is
				' absorbed by the Catch below.
				If chartFormatXML Is Nothing Then
					Return
				End If

				Dim mark As Boolean = ChartDefinition.ID = "Salesmonthly" Or _
				ChartDefinition.ID = "30000000000000000000000000000400"

				Dim Doc As New System.Xml.XmlDocument
				Doc.XmlResolver = Nothing
				' An exception stops the loop, so elements after a bad one are skipped while
				' earlier ones stay applied. A root other than chartformat fails before anything
				' is set.
				Try
					Doc.LoadXml(chartFormatXML)

					Dim RootElement As Xml.XmlElement = CType(Doc.SelectSingleNode("/chartformat"), Xml.XmlElement)

					For Each Element As Xml.XmlElement In RootElement.ChildNodes
						Select Case Element.Name
							Case "style"
								' Only the exact text 1 means unstacked; empty or any other text
								' turns stacking on.
								ChartDefinition.UseStacking = Not ( _
								Element.InnerText = "1")

							Case "legend"
								ChartDefinition.UseLegend = ChartDefinition.StringToBoolean(Element.InnerText)
							Case "type"
								ChartDefinition.ChartType = DeserializeChartTypeValue(Element.InnerText)
							Case "dimensions"
								ChartDefinition.Dimensions = DeserializeDimensionValue(Element.InnerText)
							Case "yformat"

								' Strips spreadsheet padding and colour codes: for example,
								' #,##0_);[Red](#,##0) becomes #,##0;[Red](#,##0) after the first
								' Replace and #,##0;(#,##0) after the second.
								Dim format As String = Replace(Element.InnerText, "_);", ";")
								ChartDefinition.YFormat = Replace(format, "[Red]", "")
							Case "typerows"
								ChartDefinition.UseDataSeriesInRow = ChartDefinition.StringToBoolean(Element.InnerText)
							Case "CombinationChartTypes"
								' OuterXml passes the element with its own tag to the helper,
								' whose TargetObject then replaces the definition's combination
								' types.
								Dim XMLHelper As New XMLSerializerHelper(Of CombinationChartTypes)
								XMLHelper.Deserialize(Element.OuterXml)
								ChartDefinition.CombinationChartTypes = XMLHelper.TargetObject
						End Select
					Next
				Catch e As Exception

				End Try
			End Sub

			''' <summary>
			''' Unknown or empty text falls through to clusterbar, as clusterbar itself does.
			''' </summary>
			Private Overloads Shared Function DeserializeChartTypeValue(ByVal chartType As String) As ChartTypeEnum
				Select Case chartType
					Case "gantt"
						Return ChartTypeEnum.gantt
					Case "line"
						Return ChartTypeEnum.line
					Case "pie"
						Return ChartTypeEnum.pie
					Case "bubble"
						Return ChartTypeEnum.bubble
					Case "area"
						Return ChartTypeEnum.area
					Case "combination"
						Return ChartTypeEnum.combination
				End Select
				Return ChartTypeEnum.clusterbar
			End Function

			''' <summary>
			''' Only 2 means two dimensions; anything else, including empty text, gives three,
			''' matching Serialize writing 3 for every non-two value.
			''' </summary>
			Private Overloads Shared Function DeserializeDimensionValue(ByVal dimension As String) As ChartDimensionsEnum
				Select Case dimension
					Case "2"
						Return ChartDimensionsEnum.two
					Case Else
						Return ChartDimensionsEnum.three
				End Select
			End Function
		End Class
	End Class
End Namespace
