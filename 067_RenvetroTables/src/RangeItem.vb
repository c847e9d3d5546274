' RangeItem holds a block of table rows and columns together with the styles and number formats
' its cells refer to by ID, and it is serialized to XML under the root element "Block". Rows ask
' the range, through events, for the style and number-format objects behind those IDs, and the
' range answers from its own collections. The range also keeps a selected-rows collection plus a
' parallel array of row indexes, and edits made through the selection are mirrored into Rows. It
' offers table operations such as merging another range by row label, summing or collapsing column
' spans, find-and-replace, stripping formulas, and adjusting for a culture's separators.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Globalization

Imports Renvetro.Data
Imports Renvetro.Data.Styles

<XmlRoot("Block"), _
CLSCompliant(True)> _
Public Class RangeItem
	Inherits Renvetro.Data.DataItem
	Implements ITableRange

	Private _allowEdit As Boolean = True

	''' <summary>
	''' Kept as Long but only ever assigned from the Integer properties, so the CInt in their
	''' getters cannot overflow.
	''' </summary>
	Private _startRow As Long
	Private _StartColumn As Long

	''' <summary>
	''' As a WithEvents field, assigning a new collection through the Rows setter detaches the
	''' handlers below from the old collection and attaches them to the new one.
	''' </summary>
	Private WithEvents _rows As New RowCollection
	Private _columns As ColumnCollection
	Private _lastModifiedDateTime As DateTime
	Private _lastModifiedBy As String
	Private _lastSavedID As String

	Private WithEvents _selectedRows As RowCollection
	Private _styles As StyleCollection
	Private WithEvents _numberFormats As NumberFormatCollection

	''' <summary>
	''' Indexes into Rows of the selected rows. SetSelectedRows stores the caller's array as given;
	''' after a row change it is rebuilt in Rows order, and it is Nothing when no selected row is
	''' found in Rows.
	''' </summary>
	Private _setSelectedRows() As Integer

	Private _currencySymbol As String
	<XmlIgnore()> Public RowLookupRangeItem As RangeItem
	<XmlIgnore()> Public Context As String = Nothing

	Public Sub New()
		MyBase.New()
	End Sub
	Public Sub New(ByVal key As String)
		MyBase.New()
		MyBase.ID = key
	End Sub

	Public Property Styles() As StyleCollection Implements ITableRange.Styles
		Get
			Return _styles
		End Get
		Set(ByVal value As StyleCollection)
			_styles = value
		End Set
	End Property
	Public Property NumberFormats() As NumberFormatCollection
		Get
			Return _numberFormats
		End Get
		Set(ByVal value As NumberFormatCollection)
			_numberFormats = value
		End Set
	End Property

	Public Property LastModifiedDateTime() As DateTime
		Get
			Return _lastModifiedDateTime
		End Get
		Set(ByVal value As DateTime)
			_lastModifiedDateTime = value
		End Set
	End Property

	Public Property LastModifiedBy() As String
		Get
			Return _lastModifiedBy
		End Get
		Set(ByVal value As String)
			_lastModifiedBy = value
		End Set
	End Property

	Public Property LastSavedID() As String
		Get
			Return _lastSavedID
		End Get
		Set(ByVal value As String)
			_lastSavedID = value
		End Set
	End Property

	<XmlAttribute("AllowEdit")> _
	Public Property AllowEdit() As Boolean	Implements ITableRange.AllowEdit
		Get
			Return _allowEdit
		End Get
		Set(ByVal value As Boolean)
			_allowEdit = value
		End Set
	End Property

	''' <summary>
	''' The copy is rebuilt from this range's serialized text instead of sharing references with it.
	''' </summary>
	Public Function Clone() As ITableRange Implements ITableRange.Clone
		Dim newRange As New RangeItem
		newRange.Deserialize(Me.Serialize)
		Return newRange
	End Function

	''' <summary>
	''' These explicit interface members pass straight through to the DataItem base class.
	''' </summary>
	Private Sub ITableRange_Deserialize(ByVal serializedData As String) Implements ITableRange.Deserialize
		MyBase.Deserialize(serializedData)
	End Sub
	Private Sub ITableRange_Deserialize(ByVal stream As System.IO.Stream) Implements ITableRange.Deserialize
		MyBase.Deserialize(stream)
	End Sub
	Private Sub ITableRange_Deserialize(ByVal xmlElement As System.Xml.XmlElement) Implements ITableRange.Deserialize
		MyBase.Deserialize(xmlElement)
	End Sub

	Private Property ITableRange_ID() As String Implements ITableRange.ID
		Get
			Return MyBase.ID
		End Get
		Set(ByVal value As String)
			MyBase.ID = value
		End Set
	End Property

	Private Function ITableRange_Serialize() As String Implements ITableRange.Serialize
		Return MyBase.Serialize
	End Function
	Private Sub ITableRange_Serialize(ByRef stream As System.IO.Stream) Implements ITableRange.Serialize
		MyBase.Serialize(stream)
	End Sub

	<XmlAttribute("StartCol")> _
	Public Property StartColumn() As Integer Implements ITableRange.StartColumn
		Get
			Return CInt(_StartColumn)
		End Get
		Set(ByVal value As Integer)
			_StartColumn = value
		End Set
	End Property

	<XmlAttribute("StartRow")> _
	Public Property StartRow() As Integer Implements ITableRange.StartRow
		Get
			Return CInt(_startRow)
		End Get
		Set(ByVal value As Integer)
			_startRow = value
		End Set
	End Property

	<XmlArrayItem("Column"), _
	XmlArray("Columns")> _
	Public Property Columns() As ColumnCollection
		Get
			Return _columns
		End Get
		Set(ByVal value As ColumnCollection)
			_columns = value
		End Set
	End Property
	Private Property IColumnCollection_Columns() As IColumnCollection Implements ITableRange.Columns
		Get
			Return _columns
		End Get
		Set(ByVal value As IColumnCollection)
			_columns = CType(value, ColumnCollection)
		End Set
	End Property

	<XmlElement("Row")> _
	Public Property Rows() As RowCollection
		Get
			Return _rows
		End Get
		Set(ByVal value As RowCollection)
			_rows = value
		End Set
	End Property
	Private Property Rows_IRowCollection() As IRowCollection Implements ITableRange.Rows
		Get
			Return Me.Rows
		End Get
		Set(ByVal value As IRowCollection)
			Me.Rows = CType(value, RowCollection)
		End Set
	End Property

	<XmlIgnore()> _
	Public Overrides Property Value() As Object
		Get
			' Example: one row with one cell holding 5 gives 5; one row with two cells, or any two
			' rows, gives the whole range as serialized text; no rows or an empty first row gives
			' Nothing.
			If Rows.Count = 0 Then
				Return Nothing
			ElseIf Rows.Count = 1 Then
				If Rows(0).Cells.Count = 0 Then
					Return Nothing
				ElseIf Rows(0).Cells.Count = 1 Then
					Return Rows(0).Cells(0).Value
				Else
					Return Me.Serialize()
				End If
			Else
				Return Me.Serialize()
			End If
		End Get
		Set(ByVal value As Object)
			Dim vNum As Double
			' Booleans, and anything other than a RangeItem that parses as a Double, become a
			' single-row, single-cell range. Nothing fails every test below and ends in
			' NotSupportedException.
			If TypeOf value Is Boolean OrElse (Not TypeOf value Is RangeItem AndAlso Double.TryParse(value, vNum)) Then
				Rows = New RowCollection
				Rows.AddNew()
				Rows(0).Cells.AddNew()
				Rows(0).Cells(0).Value = Value
			ElseIf TypeOf value Is String Then
				' Text starting with "<" that deserializes as a range replaces Rows inside the
				' check itself. Any other text, including malformed XML, becomes a single cell.
				If CheckForSerializedData(Value) Then
					'	No need to set Value
				Else
					Rows = New RowCollection
					Rows.AddNew()
					Rows(0).Cells.AddNew()
					Rows(0).Cells(0).Value = Value
				End If
			ElseIf TypeOf value Is RangeItem Then
				' Another range is copied by round-tripping it through its serialized text.
				Deserialize(CType(value, DataItem).Serialize)
			Else
				Throw New NotSupportedException
			End If
		End Set
	End Property

	Private Function CheckForSerializedData(ByVal serializedData As String) As Boolean

		' Any exception during deserialization returns False, so the Value setter falls back to
		' storing the text as a single cell.
		If serializedData.StartsWith("<") Then	'	serialized data
			Try
				' //specify Block as the root element
				Dim xra As New XmlAttributeOverrides
				Dim xa As New XmlAttributes
				Dim xe As New XmlElementAttribute
				xe.ElementName = "Block"
				xe.Type = GetType(RowCollection)

				' //add the XmlElementAttribute to the XmlAttributes
				xa.XmlElements.Add(xe)

				' //add the XmlAttributes to the XmlAttributeOverrides
				xra.Add(GetType(RowCollection), "Rows", xa)

				Dim s As New XmlSerializer(GetType(RangeItem))
				Dim stream As Stream = New System.IO.MemoryStream(System.Text.Encoding.Default.GetBytes(serializedData))

				' Only the rows of the parsed range are kept; its columns, styles and formats are
				' discarded.
				Rows = CType(s.Deserialize(stream), RangeItem).Rows
				Return True
			Catch ex As Exception
				Return False
			End Try
		Else
			Return False
		End If
	End Function

	Public Overrides Sub Deserialize(ByVal stream As Stream)
		' A second instance is deserialized first, and its public fields and read/write properties
		' are then copied onto this one, so existing references to this object stay valid.
		Dim xmlSerializer As New XmlSerializer(Me.GetType)
		Dim thisType As Type = Me.GetType

		Dim serializedTable As Object = xmlSerializer.Deserialize(stream)
		Dim memberValue As Object
		Dim fieldInfo As System.Reflection.FieldInfo
		For Each fieldInfo In thisType.GetFields
			memberValue = fieldInfo.GetValue(serializedTable)					'	Not XmlIgnore attribute
			' A member that comes back Nothing leaves this instance's value in place, so omitting
			' a member from the XML never clears it. Fields marked XmlIgnore always come back
			' Nothing.
			If memberValue IsNot Nothing Then
				fieldInfo.SetValue(Me, memberValue)
			End If
		Next
		Dim propertyInfo As System.Reflection.PropertyInfo
		For Each propertyInfo In thisType.GetProperties
			' Value is skipped because it is derived from Rows, and its setter would rebuild the
			' rows that were just copied.
			If propertyInfo.Name <> "Value" Then
				If propertyInfo.CanRead AndAlso propertyInfo.CanWrite Then
					memberValue = propertyInfo.GetValue(serializedTable, Nothing)
					If memberValue IsNot Nothing Then
						Try
							' A setter that throws is ignored, and the remaining properties are
							' still copied.
							propertyInfo.SetValue(Me, memberValue, Nothing)
						Catch
						End Try
					End If
				End If
			End If
		Next

	End Sub

	<XmlIgnore()> _
	Public Property SelectedRows() As IRowCollection Implements ITableRange.SelectedRows
		Get
			' The first read with no selection selects every row, for example indexes 0, 1 and 2
			' for three rows. With no rows, the index array is empty.
			If _selectedRows Is Nothing Then
				Dim selectedIndexes(Rows.Count - 1) As Integer
				For i As Integer = 0 To Rows.Count - 1
					selectedIndexes(i) = i
				Next
				Me.SetSelectedRows(selectedIndexes)
			End If
			Return _selectedRows
		End Get
		Set(ByVal value As IRowCollection)
			_selectedRows = CType(value, RowCollection)
		End Set
	End Property

	Private Sub _selectedRows_ClearCellsWithFormulas(ByVal sender As Object) Handles _selectedRows.ClearCellsWithFormulasEvent
		ClearCellsWithFormulas()
	End Sub
	''' <summary>
	''' Adds, inserts and removals made on the selected-rows collection are applied to Rows, and
	''' then the index array is rebuilt. Any exception is swallowed, so the array is rebuilt even
	''' when the mirroring fails partway.
	''' </summary>
	Private Sub _selectedRows_RowChanged(ByVal sender As Object, ByVal e As RowChangedEventArgs) _
				Handles _selectedRows.RowChanged

		Try
			Select Case e.Action
				Case RowChangedAction.Add
					Dim i As Integer = Rows.Count - 1
					If e.ReferenceRow Is Nothing Then
						Rows.Add(e.Row)
					Else
						Rows.InsertAfter(e.Row, e.ReferenceRow)
					End If
				Case RowChangedAction.InsertAfter
					Rows.InsertAfter(e.Row, e.ReferenceRow)
				Case RowChangedAction.InsertBefore
					Rows.InsertBefore(e.Row, e.ReferenceRow)
				Case RowChangedAction.Remove
					' For this one range ID, the range is saved while the row is flagged as a
					' removal, and the flag is reset afterwards so later saves do not repeat the
					' removal.
					If Me.ID IsNot Nothing AndAlso Me.ID = "db_sales_units_units" Then
						CType(e.Row, Row).InsertRemoveCommand = InsertRemoveEnum.Remove
						Me.Save()
						CType(e.Row, Row).InsertRemoveCommand = InsertRemoveEnum.None
					End If
					Rows.Remove(CType(e.Row, Row))
				Case RowChangedAction.Unknown
			End Select
		Catch
		End Try

		InitializeSelectedRowsIntegerArray()

	End Sub
	''' <summary>
	''' Rows are matched by reference, and indexes are recorded in Rows order regardless of
	''' selection order. For example, Rows a, b, c with c and a selected gives {0, 2}. The array
	''' grows by one element for each match.
	''' </summary>
	Private Sub InitializeSelectedRowsIntegerArray()

		Try

			Dim thisRowIndex As Integer = 0
			_setSelectedRows = Nothing
			For Each thisRow As Row In Rows
				For Each selectedRow As Row In SelectedRows
					If thisRow Is selectedRow Then
						If _setSelectedRows Is Nothing Then
							ReDim _setSelectedRows(0)
							_setSelectedRows(0) = thisRowIndex
						Else
							ReDim Preserve _setSelectedRows(_setSelectedRows.Length)
							_setSelectedRows(_setSelectedRows.Length - 1) = thisRowIndex
						End If
						Exit For
					End If
				Next
				thisRowIndex += 1
			Next

		Catch
		End Try

	End Sub

	Private Sub _rows_ClearCellsWithFormulas(ByVal sender As Object) Handles _rows.ClearCellsWithFormulasEvent
		ClearCellsWithFormulas()
	End Sub

	''' <summary>
	''' Fills in the format object for a row's format ID. An empty or unknown ID leaves e unchanged.
	''' </summary>
	Private Sub _rows_GetNumberFormat(ByVal sender As Object, ByVal e As GetNumberFormatEventArgs) Handles _rows.GetNumberFormat
		Try
			If e.NumberFormatID IsNot Nothing AndAlso e.NumberFormatID <> "" Then
				If NumberFormats IsNot Nothing AndAlso NumberFormats.Contains(e.NumberFormatID) Then
					e.NumberFormat = NumberFormats(e.NumberFormatID)
				End If
			End If
		Catch
		End Try
	End Sub
	''' <summary>
	''' Fills in the style object for a row's style ID. An empty or unknown ID leaves e unchanged.
	''' </summary>
	Private Sub _rows_GetStyle(ByVal sender As Object, ByVal e As GetStyleEventArgs) Handles _rows.GetStyle
		Try
			If e.StyleID IsNot Nothing AndAlso e.StyleID <> "" Then
				If Styles IsNot Nothing AndAlso Styles.Contains(e.StyleID) Then
					e.Style = Styles(e.StyleID)
				End If
			End If
		Catch
		End Try
	End Sub

	Public Sub Merge(ByVal rangeItem As ITableRange, ByVal action As TableRangeMergeAction, _
				ByVal labelsAction As TableRangeMergeLabelsAction, ByVal lookupRowRange As ITableRange) _
				Implements ITableRange.Merge

		' The lookup range is cloned so that padding or trimming its rows does not alter the
		' caller's range.
		Dim currentRangeItem As ITableRange = rangeItem.Clone
		Dim currentLookupRowRange As ITableRange = lookupRowRange.Clone

		' Aligns lookup rows with this range's rows by start row. For example, if this range
		' starts at row 3 and the lookup range at row 5, two blank rows are inserted at the front,
		' so lookup index i lines up with Rows(i). A later lookup start removes rows from the
		' front instead.
		For i As Integer = Me.StartRow To lookupRowRange.StartRow - 1
			currentLookupRowRange.Rows.InsertBefore(0)
		Next
		For i As Integer = lookupRowRange.StartRow To Me.StartRow - 1
			currentLookupRowRange.Rows.Remove(0)
		Next
		Me.Merge(rangeItem, action, labelsAction, CType(currentLookupRowRange.Rows, RowCollection))

	End Sub
	Public Sub Merge(ByVal rangeItem As ITableRange, ByVal action As TableRangeMergeAction, _
				Optional ByVal lookupRows As RowCollection = Nothing) _
				Implements ITableRange.Merge
		Merge(rangeItem, action, TableRangeMergeLabelsAction.IncludeLabels, lookupRows)
	End Sub
	Public Sub Merge(ByVal rangeItem As ITableRange, ByVal action As TableRangeMergeAction, _
				ByVal labelsAction As TableRangeMergeLabelsAction, Optional ByVal lookupRows As RowCollection = Nothing) _
				Implements ITableRange.Merge

		' Each source row is matched by the label in its first cell. An unmatched label appends a
		' new row at the end, and only as many cells as both rows share are written.
		For Each sourceRow As IRow In rangeItem.Rows
			Dim mergeRow As Row = FindRow(Convert.ToString(sourceRow.Cells(0).Value), lookupRows)
			If mergeRow Is Nothing Then
				mergeRow = Rows.InsertAfter(Rows.Count - 1)
			End If

			Dim cellCount As Integer = sourceRow.Cells.Count
			If mergeRow.Cells.Count < cellCount Then
				cellCount = mergeRow.Cells.Count
			End If

			Dim firstCell As Integer = 0
			If labelsAction = TableRangeMergeLabelsAction.ExcludeLabels Then
				firstCell = 1
			End If

			' With ExcludeLabels, target cell j receives source cell j+1, so one fewer cell is
			' written. With LabelsOnly, the loop stops after the first cell.
			For j As Integer = 0 To cellCount - 1 - firstCell
				mergeRow.Cells(j).Formula = Nothing '  make sure this cell has no formula
				' Example with Add and IncludeLabels: source [North, 10, 20] onto target [North,
				' 5, x] gives [North, 15, 20], because x does not parse and the source value is
				' copied instead.
				If action = TableRangeMergeAction.Add Then
					Dim targetNum As Double
					Dim sourceNum As Double
					' The label cell (source cell 0) is copied, never summed.
					If j + firstCell > 0 AndAlso Double.TryParse(Convert.ToString(mergeRow.Cells(j).Value), targetNum) AndAlso Double.TryParse(Convert.ToString(sourceRow.Cells(j + firstCell).Value), sourceNum) Then
						mergeRow.Cells(j).Value = targetNum + sourceNum
					Else
						mergeRow.Cells(j).Value = sourceRow.Cells(j + firstCell).Value
					End If
				Else
					mergeRow.Cells(j).Value = sourceRow.Cells(j + firstCell).Value
				End If
				If labelsAction = TableRangeMergeLabelsAction.LabelsOnly Then
					Exit For
				End If
			Next

		Next

	End Sub

	''' <summary>
	''' When a separate lookup collection is given, the match's index in that collection is used to
	''' return the row at the same index in Rows, so the two collections must line up row for row. A
	''' row whose first cell cannot be read is skipped.
	''' </summary>
	Private Function FindRow(ByVal name As String, Optional ByVal lookupRows As RowCollection = Nothing) As Row

		If lookupRows Is Nothing Then
			lookupRows = Rows
		End If

		For Each thisRow As Row In lookupRows
			Try
				If thisRow.Cells(0).Text = name Then
					If lookupRows Is Rows Then
						Return thisRow
					Else
						Dim index As Integer = lookupRows.GetIndex(thisRow)
						Return Rows(index)
					End If
				End If
			Catch
			End Try
		Next
		Return Nothing

	End Function

	''' <summary>
	''' Collapses columns startColumn through endColumn into one. For example, start 1, end 3, cells
	''' [L, 10, 20, 30] with Instruction "1" become [L, 60]: the endColumn cell holds the result and
	''' slides down to index startColumn.
	''' </summary>
	Public Sub SumAndCollapseColumns(ByVal startColumn As Integer, ByVal endColumn As Integer, Optional ByVal dateLabel As String = Nothing) _
			Implements ITableRange.SumAndCollapseColumns

		Dim newDateRow As Boolean
		' The column collection's synchronize setting is saved here and restored at the end.
		Dim synchronize As Boolean
		If Columns IsNot Nothing Then
			synchronize = Columns.SynchronizeColumnsAndRowCells
		End If

		' Column definitions are removed from the back so the remaining indexes stay valid; the
		' one at startColumn is kept.
		For i As Integer = endColumn To startColumn + 1 Step -1
			If Columns IsNot Nothing Then
				Columns.RemoveAt(i)
			End If
		Next

		For Each thisRow As Row In Rows

			Dim total As Double = 0
			For i As Integer = startColumn To endColumn	'	do not sum first col (at index zero)
				Dim parsedValue As Double
				If thisRow.Cells(i).Value IsNot Nothing AndAlso Double.TryParse(thisRow.Cells(i).Value, parsedValue) Then
					total += CType(thisRow.Cells(i).Value, Double)
				End If
			Next

			newDateRow = False
			' When a label is given and the last cell's formula contains "PS_DateSetting", that
			' cell shows the label and no total is written.
			If dateLabel IsNot Nothing AndAlso thisRow.Cells(endColumn).Formula IsNot Nothing AndAlso thisRow.Cells(endColumn).Formula.Contains("PS_DateSetting") Then
				newDateRow = True
				With thisRow.Cells(endColumn)
					.Value = dateLabel
					.FormattedText = dateLabel
					.Formula = Nothing
				End With
			End If

			If Not newDateRow Then
				' A total replaces the last cell only if the cell shows text and the row has an
				' Instruction. "1" writes the sum, "2" writes the sum divided by 3, and every
				' other instruction leaves the cell as it is.
				If thisRow.Cells(endColumn).Text IsNot Nothing AndAlso thisRow.Cells(endColumn).Text <> "" Then
					If thisRow.Instruction IsNot Nothing Then
						With thisRow.Cells(endColumn)
							Select Case thisRow.Instruction
								Case "1"
									.Value = total
									If .NumberFormat IsNot Nothing Then
										.FormattedText = total.ToString(.NumberFormat.Text)
									Else
										.FormattedText = CStr(total)
									End If
									.Formula = Nothing
								Case "2"
									.Value = total / 3
									If .NumberFormat IsNot Nothing Then
										.FormattedText = (total / 3).ToString(.NumberFormat.Text)
									Else
										.FormattedText = CStr(total / 3)
									End If
									.Formula = Nothing
								Case "3"
								Case "4"
							End Select
						End With
					End If
				End If
			End If

			' The cells from startColumn up to endColumn-1 are removed from the back, which keeps
			' the endColumn cell.
			For i As Integer = endColumn - 1 To startColumn Step -1
				thisRow.Cells.RemoveAt(i)
			Next

		Next

		If Columns IsNot Nothing Then
			Columns.SynchronizeColumnsAndRowCells = synchronize
		End If

	End Sub
	''' <summary>
	''' Appends a total after endColumn in every row, and non-numeric cells are skipped. For
	''' example, [L, 10, x, 30] with start 1 and end 3 gets 40 at index 4.
	''' </summary>
	Public Sub SumAndInsertTotalColumn(ByVal startColumn As Integer, ByVal endColumn As Integer) _
			Implements ITableRange.SumAndInsertTotalColumn

		Dim synchronize As Boolean
		If Columns IsNot Nothing Then
			synchronize = Columns.SynchronizeColumnsAndRowCells
		End If

		If Columns IsNot Nothing Then
			Columns.InsertAfter(endColumn)
		End If

		For Each thisRow As Row In Rows

			Dim total As Double = 0
			For i As Integer = startColumn To endColumn	'	do not sum first col (at index zero)
				Dim parsedValue As Double
				If thisRow.Cells(i).Value IsNot Nothing AndAlso Double.TryParse(thisRow.Cells(i).Value, parsedValue) Then
					total += parsedValue
				End If
			Next

			thisRow.Cells.InsertAfter(endColumn)
			thisRow.Cells(endColumn + 1).Value = total

		Next

		If Columns IsNot Nothing Then
			Columns.SynchronizeColumnsAndRowCells = synchronize
		End If

	End Sub

	''' <summary>
	''' Without SearchFormulas only string values are examined, and with it only formulas. A partial
	''' match replaces the whole value or formula, not just the matched text: "Q1 plan" with find
	''' "Q1" becomes exactly replacement.
	''' </summary>
	Public Sub ReplaceValues(ByVal find As String, ByVal replacement As String, Optional ByVal ExactMatch As Boolean = True, Optional ByVal SearchFormulas As Boolean = False) Implements ITableRange.ReplaceValues
		For Each thisRow As Row In Rows
			For Each thisCell As Cell In thisRow.Cells
				If Not SearchFormulas AndAlso TypeOf (thisCell.Value) Is String Then
					If ExactMatch AndAlso thisCell.Value = find Then
					ElseIf Not ExactMatch AndAlso CStr(thisCell.Value).Contains(find) Then
					Else
						Continue For
					End If
					thisCell.Value = replacement
				ElseIf SearchFormulas AndAlso thisCell.Formula IsNot Nothing Then
					If ExactMatch AndAlso thisCell.Formula = find Then
					ElseIf Not ExactMatch AndAlso thisCell.Formula.Contains(find) Then
					Else
						Continue For
					End If
					thisCell.Formula = replacement
				End If
			Next
		Next
	End Sub

	''' <summary>
	''' Cells that carry a formula lose both their formula and their value, and all other cells are
	''' untouched. Both row collections route their clear events here. An exception stops the loop
	''' and is swallowed.
	''' </summary>
	Public Sub ClearCellsWithFormulas() Implements ITableRange.ClearCellsWithFormulas

		Try

			Me.Context = "wizard"
			If Rows IsNot Nothing Then
				For Each thisRow As Row In Rows
					If thisRow.Cells IsNot Nothing Then
						For Each thisCell As Cell In thisRow.Cells
							If thisCell.Formula IsNot Nothing Then
								thisCell.Value = Nothing
								thisCell.Formula = Nothing
							End If
						Next
					End If
				Next
			End If
		Catch
		End Try

	End Sub
	Public Sub RemoveHiddenRowsAndColumns() Implements ITableRange.RemoveHiddenRowsAndColumns

		If Columns IsNot Nothing Then

			Dim nHiddenColumns As Integer = 0
			Dim i As Integer
			Dim thisColumn As Column
			For i = Columns.Count - 1 To 0 Step -1
				thisColumn = Columns(i)
				If thisColumn.IsHidden = True Or thisColumn.Width = 0 Then
					nHiddenColumns += 1
				End If
			Next
			' Hidden or zero-width columns are removed only if at least two visible columns would
			' remain. With four columns and two hidden, both are removed; with three columns and
			' two hidden, none are.
			If nHiddenColumns + 1 < Columns.Count Then	'	Leave at least one column
				' Columns and the matching cell in every row are removed together from the back,
				' so indexes stay aligned.
				For i = Columns.Count - 1 To 0 Step -1
					thisColumn = Columns(i)
					If thisColumn.IsHidden = True Or thisColumn.Width = 0 Then
						Columns.RemoveAt(i)
						For Each thisRow As Row In Rows
							thisRow.Cells.RemoveAt(i)
						Next
					End If
				Next
			End If

			' Hidden rows are removed only when the range has a column collection.
			For i = Rows.Count - 1 To 0 Step -1
				Dim hiddenRow As Row = Rows(i)
				If hiddenRow.IsHidden = True Then
					Rows.RemoveAt(i)
				End If
			Next

		End If

	End Sub

	''' <summary>
	''' Returns False at the first number format whose group pattern conflicts with the culture's
	''' currency group separator. A non-breaking space between digits conflicts with ",", and "#,#"
	''' conflicts with a space. Any other separator always gives True.
	''' </summary>
	Public Function ValidateNumberFormats(ByVal culture As System.Globalization.CultureInfo) As Boolean Implements ITableRange.ValidateNumberFormats

		Dim currentGroupSeparator As String = culture.NumberFormat.CurrencyGroupSeparator
		Dim valid As Boolean = True
		If NumberFormats IsNot Nothing Then
			For Each item As NumberFormatItem In NumberFormats
				If item.Text IsNot Nothing Then
					Select Case currentGroupSeparator
						Case ","
							If item.Text.Contains("#" & ChrW(160) & "#") Then
								valid = False
								Exit For
							End If
						Case " "
							If item.Text.Contains("#,#") Then
								valid = False
								Exit For
							End If
					End Select
				End If
			Next
		End If
		Return valid

	End Function

	Public Sub ClearAllFormats() Implements ITableRange.ClearAllFormats
		ClearNumberFormats()
		ClearStyles()
	End Sub
	Public Sub ClearNumberFormats() Implements ITableRange.ClearNumberFormats
		' When a collection is cleared, every cell's ID is also reset so that no cell points at a
		' format or style that no longer exists.
		If NumberFormats IsNot Nothing AndAlso NumberFormats.Count > 0 Then
			NumberFormats.Clear()
			For Each thisRow As Row In Rows
				For Each thisCell As Cell In thisRow.Cells
					thisCell.NumberFormatId = Nothing
				Next
			Next
		End If
	End Sub
	Public Sub ClearStyles() Implements ITableRange.ClearStyles
		If Styles IsNot Nothing AndAlso Styles.Count > 0 Then
			Styles.Clear()
			For Each thisRow As Row In Rows
				For Each thisCell As Cell In thisRow.Cells
					thisCell.StyleId = Nothing
				Next
			Next
		End If
	End Sub

	Public Sub ApplyCultureToCellValues(ByVal culture As System.Globalization.CultureInfo) _
			Implements ITableRange.ApplyCultureToCellValues

		Dim currentGroupSeparator As String = culture.NumberFormat.CurrencyGroupSeparator
		Dim thisCurrentDecimalSeparator As String

		For Each thisRow As Row In Rows
			' Only a number written with the other separators has its commas and periods swapped,
			' so "3.5" becomes "3,5" and "1,234.5" becomes "1.234,5" under a "," separator. Other
			' text, and other separators, leave the text unchanged.
			thisCurrentDecimalSeparator = culture.NumberFormat.CurrencyDecimalSeparator
			For Each thisCell As Cell In thisRow.Cells
				If thisCell.Text IsNot Nothing Then
					Select Case thisCurrentDecimalSeparator
						Case "."
							' With a "." decimal separator, "1.234,5" becomes "1,234.5".
							thisCell.Text = SwapSeparatorsOfNumber(thisCell.Text, ".", ",")
						Case ","
							thisCell.Text = SwapSeparatorsOfNumber(thisCell.Text, ",", ".")
					End Select
				End If
			Next
		Next

	End Sub

	''' <summary>
	''' Returns a number written with decimalSeparator and groupSeparator the other way round with
	''' its commas and periods swapped, and any other text as it is. A number that reads either
	''' way, such as "1,234" under a "." separator, is taken as already written for the culture.
	''' </summary>
	Private Shared Function SwapSeparatorsOfNumber(ByVal text As String, ByVal decimalSeparator As String, ByVal groupSeparator As String) As String
		' Matches optional non-digit text, an integer written either with thousands groups or as
		' plain digits, an optional decimal part, then optional non-digit text. G and D are
		' replaced with the escaped group and decimal separators.
		Const number As String = "^[^\d.,]*(\d{1,3}(G\d{3})*|\d+)(D\d+)?[^\d.,]*$"
		Dim written As String = number.Replace("G", "\" & groupSeparator).Replace("D", "\" & decimalSeparator)
		Dim other As String = number.Replace("G", "\" & decimalSeparator).Replace("D", "\" & groupSeparator)
		' The text is left alone if it already fits the culture or if it does not fit the swapped
		' form. For example, with decimal "," and group ".", "1,234.5" fails the first pattern but
		' fits the second.
		If System.Text.RegularExpressions.Regex.IsMatch(text, written) OrElse Not System.Text.RegularExpressions.Regex.IsMatch(text, other) Then Return text
		' A null character stands in for the decimal separator during the swap, so text that
		' already contains one would come out wrong.
		Return text.Replace(decimalSeparator, vbNullChar).Replace(groupSeparator, decimalSeparator).Replace(vbNullChar, groupSeparator)
	End Function

	''' <summary>
	''' An existing selection collection is passed to Rows.GetSelectedRows to be refilled. Passing
	''' Nothing clears the selection and also sets the stored index array to Nothing.
	''' </summary>
	Public Function SetSelectedRows(ByVal rows() As Integer) As Object Implements ITableRange.SetSelectedRows

		Me._setSelectedRows = rows
		If _selectedRows IsNot Nothing AndAlso rows IsNot Nothing Then
			_selectedRows = Me.Rows.GetSelectedRows(rows, _selectedRows)
		ElseIf rows IsNot Nothing Then
			_selectedRows = Me.Rows.GetSelectedRows(rows)
		ElseIf _selectedRows IsNot Nothing Then
			_selectedRows.Clear()
		End If

		Return Me._setSelectedRows

	End Function

	''' <summary>
	''' Returns the stored index array as it is; it stays Nothing until a selection is set or
	''' SelectedRows is first read.
	''' </summary>
	Public Function GetSelectedRows() As Integer() Implements ITableRange.GetSelectedRows
		Return Me._setSelectedRows
	End Function

	Public Sub Refresh()

		If Rows IsNot Nothing Then
			For Each thisRow As Row In Rows
				thisRow.Refresh()
			Next
		End If
		' Observers receive "AfterRefresh" only after every row has been refreshed.
		OnUpdate(Me, New NotifyObserverEventArgs("AfterRefresh", Nothing))

	End Sub

	''' <summary>
	''' Returns the number format text used most often in the first row, or Nothing when there are
	''' no rows or no formats. A format's first occurrence is stored as 0, so A, B, B counts as A=0,
	''' B=1 and returns B.
	''' </summary>
	Public Function GetDefaultNumberFormat() As String

		Dim defaultNumberFormat As String = Nothing

		Dim numberFormatList As New Dictionary(Of String, Integer)

		Try
			If Rows.Count > 0 Then
				For Each thisCell As Cell In Rows(0).Cells
					If thisCell.NumberFormat IsNot Nothing AndAlso Not String.IsNullOrEmpty(thisCell.NumberFormat.Text) Then
						Dim numberFormat As String = thisCell.NumberFormat.Text
						If numberFormatList.ContainsKey(numberFormat) Then
							numberFormatList(numberFormat) += 1
						Else
							numberFormatList.Add(numberFormat, Nothing)
						End If
					End If
				Next

				For Each numberFormat As String In numberFormatList.Keys
					If String.IsNullOrEmpty(defaultNumberFormat) Then
						defaultNumberFormat = numberFormat
					Else
						If numberFormatList(numberFormat) > numberFormatList(defaultNumberFormat) Then
							defaultNumberFormat = numberFormat
						End If
					End If
				Next
			End If
		Catch
		End Try

		Return defaultNumberFormat

	End Function

	<XmlIgnore()> _
	Public Property DefaultCurrencySymbol() As String
		Get
			Return _currencySymbol
		End Get
		Set(ByVal value As String)
			_currencySymbol = value
		End Set
	End Property

	Public Event Update(ByVal sender As Object, ByVal e As Renvetro.Data.NotifyObserverEventArgs)
	Public Sub OnUpdate(ByVal sender As Object, ByVal e As Renvetro.Data.NotifyObserverEventArgs)
		RaiseEvent Update(sender, e)
	End Sub

End Class
