' Shows the selected rows of a range item as an editable line chart with a data grid, where the
' first column gives each series its label and the remaining columns give the points. Setting
' Columns, RangeItem, SelectedRow or NumberFormat, as well as resize, paint, mouse and range
' events, all lead to UpdateChart. UpdateChart validates the inputs, rebuilds one series or all of
' them, raises the Y axis maximum and refreshes the total. Values come back through typing in the
' grid, clicking inside the plot and the growth-rate track bar, and each of these writes into the
' range data and redraws. Values are read through each column's PropertyInfo on a row, while chart
' edits go to the row's Cells, found from the last three digits of the column's property name.
Imports System.Globalization
Imports Renvetro.Tables
Imports Renvetro.Data
Imports DravoTec.WinForms
Partial Public Class ForecasterControl
    Implements IForecasterControl

    ''' <summary>
    ''' Column 0 supplies series labels; columns 1 onward each supply one chart point, so the point
    ''' count is Columns.Count - 1.
    ''' </summary>
    Private _columns As ForecasterColumnCollection
    Private WithEvents _rangeItem As Renvetro.Tables.RangeItem
    ''' <summary>
    ''' Index into RangeItem.SelectedRows of the row that is charted in single-row mode and used for
    ''' the total and growth rate. In multi-row mode it is the row shaded in the grid.
    ''' </summary>
    Private _selectedRow As Integer
    Private _useGrowthRate As Boolean
    Private _useMultipleRows As Boolean
    Private _useFirstColumnAsRowLabel As Object = True
    Private _numberFormat As String
    ''' <summary>
    ''' Copy of the number format with the current culture's separators rewritten to comma and
    ''' period; used only for the total text.
    ''' </summary>
    Private _localizedNumberFormat As String

    ''' <summary>
    ''' Each flag allows one extra redraw, on the first paint and the first mouse move respectively,
    ''' and then stays False.
    ''' </summary>
    Private paintFix As Boolean = True
    Private paintFix2 As Boolean = True

    Public Property Columns() As ForecasterColumnCollection Implements IForecasterControl.Columns
        Get
            Return _columns
        End Get
        Set(ByVal value As ForecasterColumnCollection)
            ' The handler moves from the old collection to the new one, so only the current
            ' collection's UpdateChart event causes redraws.
            If _columns IsNot Nothing Then RemoveHandler _columns.UpdateChart, AddressOf NotifyUpdateChart
            _columns = value
            If _columns IsNot Nothing Then AddHandler _columns.UpdateChart, AddressOf NotifyUpdateChart
        End Set

    End Property

    Public Property RangeItem() As Renvetro.Tables.RangeItem Implements IForecasterControl.RangeItem
        Get
            Return _rangeItem
        End Get
        Set(ByVal value As Renvetro.Tables.RangeItem)

            _rangeItem = value
            ' A new range item supplies the currency symbol, but its default number format is used
            ' only when no format is set yet, so an explicit format survives a change of range.
            If Not _rangeItem Is Nothing Then
                CurrencySymbol = _rangeItem.DefaultCurrencySymbol
                'use default number format
                If String.IsNullOrEmpty(NumberFormat) Then NumberFormat = _rangeItem.GetDefaultNumberFormat

            End If
            ' Redraws even when the value is Nothing; UpdateChart then clears the data and stops
            ' at ValidChartData.
            UpdateChart()
        End Set
    End Property

    Public Sub NotifyUpdateChart(ByVal sender As Object)
        UpdateChart()
    End Sub

    Private WithEvents _datagrid As DravoTec.WinForms.DataGrid

    Private Sub UpdateChart()
        ' Any exception while drawing is caught and discarded, so the chart keeps whatever it
        ' already shows.
        Try
            ' Clearing first means that data failing validation leaves an empty chart.
            Chart1.Data.Clear()
            Chart1.DataGrid.Visible = True
            Chart1.DataGrid.ShowMarkers = True

            If ValidChartData() Then
                Chart1.AxisY.AutoScale = True

                If UseMultipleRows Then
                    UpdateChartAllSeries()
                Else
                    UpdateChartSelectedSeries()
                End If

                'set max chart value so there is some visible area
                If Chart1.AxisY.LabelsFormat.Format = AxisFormat.Percentage Then
                    ' A percent axis is raised to a maximum of at least 1 so small values still
                    ' have visible room, and AutoScale is switched back on after Max is set.
                    If Chart1.AxisY.Max < 1 Then
                        Chart1.AxisY.Max = 1
                        Chart1.AxisY.AutoScale = True
                    End If
                ElseIf Chart1.AxisY.Max < 100 Then
                    ' Other formats get a maximum of at least 100 for the same reason.
                    Chart1.AxisY.Max = 100
                    Chart1.AxisY.AutoScale = True
                End If

                TotalText.Text = GetTotal()

                'set row colour
                Dim htmlColor As Color
                If UseMultipleRows Then
                    For rowNumber As Integer = 0 To Chart1.Series.Count - 1
                        ' Grid rows follow series order, which is SelectedRows order, so the row
                        ' at _selectedRow is shaded light grey and all others white.
                        If rowNumber = Me._selectedRow Then htmlColor = Color.LightGray Else htmlColor = Color.White
                        Chart1.DataGrid.Cells(rowNumber).BackColor = htmlColor
                    Next
                End If
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sums the selected row's values in columns 1 through the current point count. With no number
    ''' format, the sum is rounded to a whole number and returned as text; otherwise it is formatted
    ''' with the localized format.
    ''' </summary>
    Private Function GetTotal() As String
        Dim row As Renvetro.Tables.Row = DirectCast(_rangeItem.SelectedRows(SelectedRow), Renvetro.Tables.Row)
        Dim cellTotal As Double = 0
        ' The loop bound is Chart1.Data.Points, as set by the last redraw, rather than
        ' Columns.Count.
        For index As Integer = 1 To Chart1.Data.Points
            Dim cellValue As Double = Columns(index).PropertyInfo.GetValue(row, Nothing)
            cellTotal += cellValue
        Next
        If NumberFormat = "" Then
           Return Math.Round(cellTotal)
        Else
           Return Format(cellTotal, _localizedNumberFormat)
        End If

    End Function

    ''' <summary>
    ''' Charts only the row at SelectedRow as a single series. With 13 columns, column 0 gives the
    ''' series text and columns 1 to 12 fill points 0 to 11, each labelled with its column header.
    ''' </summary>
    Private Sub UpdateChartSelectedSeries()
        Chart1.Data.Series = 1
        Chart1.Data.Points = Columns.Count - 1
        Chart1.Series(0).MarkerShape = MarkerShape.FilledCircle

        'populate chart
        Dim row As Renvetro.Tables.Row = DirectCast(_rangeItem.SelectedRows(SelectedRow), Renvetro.Tables.Row)

        For index As Integer = 1 To Chart1.Data.Points
            Dim cellValue As Double = Columns(index).PropertyInfo.GetValue(row, Nothing)
            ' The point index is the column index minus one because column 0 holds the label.
            Chart1.Data(0, index - 1) = cellValue
        Next

        'add row label
        Dim cellLabel As String = Columns(0).PropertyInfo.GetValue(row, Nothing)
        Chart1.Series(0).Text = cellLabel

        'populate labels
        Chart1.AxisX.Labels.Clear()
        For index As Integer = 1 To Columns.Count - 1
            Chart1.AxisX.Labels.Add(Columns(index).HeaderText)
        Next

    End Sub

    ''' <summary>
    ''' Charts one series per selected row in SelectedRows order, so series n and grid row n both
    ''' refer to SelectedRows(n); the point layout and axis labels match single-row mode.
    ''' </summary>
    Private Sub UpdateChartAllSeries()
        Chart1.Data.Series = RangeItem.SelectedRows.Count
        Chart1.Data.Points = Columns.Count - 1

        'populate chart one row at a time
        For rowNumber As Integer = 0 To Chart1.Data.Series - 1

            'set graph style
            Chart1.Series(rowNumber).MarkerShape = MarkerShape.FilledCircle

            'populate series
            Dim row As Renvetro.Tables.Row = DirectCast(_rangeItem.SelectedRows(rowNumber), Renvetro.Tables.Row)

            For index As Integer = 1 To Chart1.Data.Points
                Dim cellValue As Double = Columns(index).PropertyInfo.GetValue(row, Nothing)
                Chart1.Data(rowNumber, index - 1) = cellValue
            Next

        Next
        'add row label
        For rowNumber As Integer = 0 To Chart1.Data.Series - 1
            Dim row As Renvetro.Tables.Row = DirectCast(_rangeItem.SelectedRows(rowNumber), Renvetro.Tables.Row)
            Dim cell = _rangeItem.SelectedRows(rowNumber).Cells(0)
            Dim cellLabel As String = Columns(0).PropertyInfo.GetValue(row, Nothing)
            Chart1.Series(rowNumber).Text = cellLabel
            cell = Nothing
        Next

        'populate labels
        Chart1.AxisX.Labels.Clear()
        For index As Integer = 1 To Columns.Count - 1
            Chart1.AxisX.Labels.Add(Columns(index).HeaderText)
        Next
    End Sub

    Private Sub UpdateChartOLD()

    End Sub

    ''' <summary>
    ''' True only when there is a range item, a column collection, at least one selected row and at
    ''' least one column; any exception during the check counts as invalid.
    ''' </summary>
    Private Function ValidChartData() As Boolean
        Try
            If RangeItem Is Nothing Or Columns Is Nothing Then Return False
            If RangeItem.SelectedRows Is Nothing Then Return False
            If RangeItem.SelectedRows.Count = 0 Or Columns.Count = 0 Then Return False
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The value is used as given, so it must be a valid index into RangeItem.SelectedRows; setting
    ''' it redraws at once when a range item is present.
    ''' </summary>
    Public Property SelectedRow() As Integer Implements IForecasterControl.SelectedRow
        Get
            Return _selectedRow
        End Get
        Set(ByVal value As Integer)
            _selectedRow = value
            'update chart
            If Not RangeItem Is Nothing Then
                UpdateChart()
            End If

        End Set
    End Property

    Public Property UseGrowthRate() As Boolean Implements IForecasterControl.UseGrowthRate
        Get
            Return _useGrowthRate
        End Get
        Set(ByVal value As Boolean)
            _useGrowthRate = value
        End Set
    End Property

    Public Property UseMultipleRows() As Boolean Implements IForecasterControl.UseMultipleRows
        Get
            Return _useMultipleRows
        End Get
        Set(ByVal value As Boolean)
            _useMultipleRows = value
            ' Chart highlighting follows this flag, and grid highlighting covers whole series;
            ' MouseDown and MouseUp keep Highlight.Enabled in step with the flag.
            Chart1.Highlight.Enabled = _useMultipleRows
            Chart1.DataGrid.Highlight.DataCells = DravoTec.WinForms.DataGridHighlightStyle.Series
        End Set
    End Property

    Public Property UseFirstColumnAsRowLabel() As Boolean Implements IForecasterControl.UseFirstColumnAsRowLabel
        Get
            Return CBool(_useFirstColumnAsRowLabel)
        End Get
        Set(ByVal value As Boolean)
            _useFirstColumnAsRowLabel = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        _columns = New ForecasterColumnCollection
        ' Wires the default collection so its UpdateChart event redraws the chart, as the Columns
        ' setter does for a replacement collection.
        AddHandler _columns.UpdateChart, AddressOf NotifyUpdateChart

    End Sub

    Private Sub ForecasterControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Handles a value typed into the chart's grid. e.Point is zero-based over the data columns, so
    ''' e.Point + 1 picks the Columns entry whose property name gives the cell index.
    ''' </summary>
    Private Sub Chart1_DataChangedByUser(ByVal sender As Object, ByVal e As DravoTec.WinForms.PointLabelEventArgs) Handles Chart1.DataChangedByUser
        'get cell index
        Dim cellIndex As Integer = GetCellIndex(Columns(e.Point + 1).DataPropertyName)
        Dim newValue As Double
        Try
            ' With a percent format, the text "15%" or "15" is stored as 0.15.
            If Not NumberFormat Is Nothing AndAlso NumberFormat.Contains("%") Then
                If e.Text.Contains("%") Then e.Text = e.Text.Replace("%", "")
                newValue = CType(e.Text, Double) / 100
            Else
                'get new cell value
                newValue = CType(e.Text, Double)
            End If

            ' In multi-row mode the edited series number picks the row; otherwise the edit goes to
            ' SelectedRow. Clearing Formula keeps the typed number as a plain value.
            If UseMultipleRows = True Then
                With RangeItem.SelectedRows(Integer.Parse(e.Series)).Cells(cellIndex)
                    .Value = newValue
                    .Formula = Nothing
                End With
            Else
                With RangeItem.SelectedRows(SelectedRow).Cells(cellIndex)
                    .Value = newValue
                    .Formula = Nothing
                End With
            End If

            ' A full redraw happens only when the new value lies outside the current axis range;
            ' otherwise only the total is refreshed.
            If newValue > Chart1.AxisY.Max Or newValue < Chart1.AxisY.Min Then
                UpdateChart()
            End If

            TotalText.Text = GetTotal()

        Catch ex As Exception
            ' Text that cannot be converted to Double ends here, and the redraw replaces it with
            ' the stored data.
            UpdateChart()
        End Try
    End Sub

    ''' <summary>
    ''' Treats the last three characters of the property name as a one-based cell number, so a name
    ''' ending in "007" gives index 6. An ending that is not numeric makes Integer.Parse throw.
    ''' </summary>
    Private Function GetCellIndex(ByVal columnPropertyName As String) As Integer
        'return the cell index where last 3 characters of property name are cell number
        Dim cellNumber As String = Strings.Right(columnPropertyName, 3)
        Return Integer.Parse(cellNumber) - 1
    End Function

    ''' <summary>
    ''' Assigning the field back through the property re-runs its setter, which reloads the currency
    ''' symbol, applies a default format if none is set, and redraws.
    ''' </summary>
    Private Sub _rangeItem_Update(ByVal sender As Object, ByVal e As Renvetro.Data.NotifyObserverEventArgs) Handles _rangeItem.Update
        'Data has been updated (eg. when a random data generator is used)
        RangeItem = _rangeItem
    End Sub

    Private Sub _rangeItem_UpdateDataItem(ByVal sender As Object, ByRef e As Renvetro.Data.UpdateDataItemEventArgs) Handles _rangeItem.UpdateDataItem
        ' Select Case does not fall through, so only AfterReturn redraws; the delete, insert and
        ' move cases do nothing.
        Select Case e.Action
            Case UpdateDataItemAction.AfterDelete
            Case UpdateDataItemAction.AfterInsert
            Case UpdateDataItemAction.AfterMove
            Case UpdateDataItemAction.AfterReturn
                UpdateChart()

        End Select
    End Sub
    ''' <summary>
    ''' Ticking the box enables the track bar and its label and applies the current rate at once;
    ''' unticking leaves the values as they are.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        TrackBar1.Enabled = CheckBox1.Checked
        percentLabel.Enabled = CheckBox1.Checked
        If CheckBox1.Checked Then ApplyGrowthRate()
    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        percentLabel.Text = TrackBar1.Value & "%"
        ApplyGrowthRate()
    End Sub

    ''' <summary>
    ''' Nothing is returned as "", so callers can compare against "" without a null check.
    ''' </summary>
    Public Property NumberFormat() As String Implements IForecasterControl.NumberFormat
        Get
            If _numberFormat Is Nothing Then
                Return ""
            Else
                Return _numberFormat
            End If

        End Get
        Set(ByVal value As String)
            _numberFormat = value

            _localizedNumberFormat = value
            ' For a culture with "." grouping and "," decimals, "#.##0,00" first has its group
            ' separator turned into a NUL placeholder, then its decimal separator turned into ".",
            ' and finally the placeholder turned into ",", giving "#,##0.00". The placeholder
            ' keeps the two separators from being confused.
            If Not _localizedNumberFormat Is Nothing AndAlso _localizedNumberFormat <> "" Then
                Dim nfi = CultureInfo.CurrentCulture.NumberFormat
                'CurrencyDecimalSeparator CurrencyGroupSeparator
                If nfi.CurrencyGroupSeparator <> "," Then
                    _localizedNumberFormat = _localizedNumberFormat.Replace(nfi.CurrencyGroupSeparator, ChrW(0))
                End If
                If nfi.CurrencyDecimalSeparator <> "." Then
                    _localizedNumberFormat = _localizedNumberFormat.Replace(nfi.CurrencyDecimalSeparator, ".")
                End If
                _localizedNumberFormat = _localizedNumberFormat.Replace(ChrW(0), ",")
                nfi = Nothing
            End If

            ' "", "#,##0" and "0" give General axis labels, any format containing "%" gives
            ' Percentage labels, and other non-empty formats are passed on as a custom format.
            Select Case NumberFormat
                Case ""
                    Chart1.AxisY.LabelsFormat.Format = DravoTec.WinForms.AxisFormat.General
                Case "#,##0", "0"
                    Chart1.AxisY.LabelsFormat.Format = DravoTec.WinForms.AxisFormat.General
                Case Else
                    If _numberFormat.Contains("%") Then
                        Chart1.AxisY.LabelsFormat.Format = DravoTec.WinForms.AxisFormat.Percentage
                    ElseIf _numberFormat IsNot Nothing Then
                        Chart1.AxisY.LabelsFormat.CustomFormat = _numberFormat
                    Else
                        Chart1.AxisY.LabelsFormat.Format = DravoTec.WinForms.AxisFormat.Currency
                    End If
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Builds a compounding series from the selected row. The track bar value is a percent, so 5
    ''' gives a rate of 1.05, and each column from 2 onward becomes the previous column times the
    ''' rate, rounded.
    ''' </summary>
    Private Sub ApplyGrowthRate()
        Dim row As Renvetro.Tables.Row
        'calculate growth rate
        Dim growthRate As Double = (TrackBar1.Value + 100) / 100

        'get selected row
        row = DirectCast(_rangeItem.SelectedRows(SelectedRow), Renvetro.Tables.Row)

        'get current total
        Dim cellTotal As Double = 0
        ' Column index - 1 was already rewritten on the previous pass, so growth compounds: 100 in
        ' column 1 gives 105, then 110.25 rounded to 110. Column 1 stays as the base.
        For index As Integer = 2 To Chart1.Data.Points
            Dim newVal As Double = Columns(index - 1).PropertyInfo.GetValue(row, Nothing) * growthRate
            newVal = RoundValue(newVal)
            ' The result is written back as text through the column's property setter.
            Columns(index).PropertyInfo.SetValue(row, CType(newVal, String), Nothing)
        Next

        'update chart
        UpdateChart()

    End Sub

    Private Sub Chart1_MouseClick(ByVal sender As Object, ByVal e As DravoTec.WinForms.HitTestEventArgs) Handles Chart1.MouseClick
        If UseMultipleRows Then
            Select Case e.HitType
                Case DravoTec.WinForms.HitType.DataTable
                    ' In multi-row mode, clicking a grid row makes that series the selected row.
                    If e.Series >= 0 Then Me.SelectedRow = e.Series
            End Select
        End If

    End Sub

    Private Sub Chart1_MouseDoubleClick(ByVal sender As Object, ByVal e As DravoTec.WinForms.HitTestEventArgs) Handles Chart1.MouseDoubleClick
    End Sub

    Private Sub Chart1_MouseDown(ByVal sender As Object, ByVal e As DravoTec.WinForms.HitTestEventArgs) Handles Chart1.MouseDown
        ' Over the grid, dragging and highlighting are turned off so cells can be edited;
        ' elsewhere dragging is on and highlighting follows UseMultipleRows.
        If e.HitType = DravoTec.WinForms.HitType.DataTable Then
            Me.Chart1.AllowDrag = False
            Me.Chart1.AllowDrop = False
            Me.Chart1.Highlight.Enabled = False
        Else
            Me.Chart1.AllowDrag = True
            Me.Chart1.AllowDrop = True
            Me.Chart1.Highlight.Enabled = _useMultipleRows
        End If

        Select Case e.HitType.ToString
            Case "InsideArea"
                ' A click in the plot sets a cell of the SelectedRow row to the Y value at the
                ' click, rounded by RoundValue. The X value is used directly as a Columns index,
                ' where 0 is the label column, so only positive indexes write.
                Dim columnIndex As Integer = Chart1.AxisX.PixelToValue(e.X)
                Dim cellValue As Double = Chart1.AxisY.PixelToValue(e.Y)
                If columnIndex > 0 Then
                    'retrieve the correct column index
                    Dim cellIndex As Integer = GetCellIndex(Columns(columnIndex).DataPropertyName)
                    'update selected row with selected value
                    With RangeItem.SelectedRows(SelectedRow).Cells(cellIndex)
                        .Value = RoundValue(cellValue)
                        .Formula = Nothing
                    End With
                    'update chart
                    UpdateChart()
                End If
            Case "Point"
                ' In multi-row mode, clicking a point selects that point's series as the row.
                If UseMultipleRows Then SelectedRow = e.Series
        End Select
    End Sub

    ''' <summary>
    ''' Values above 1 or below -1 are rounded to whole numbers, and values between them to two
    ''' decimals so fractions such as percentages keep precision: 12.4 gives 12 and 0.4567 gives
    ''' 0.46.
    ''' </summary>
    Private Function RoundValue(ByVal value As Double) As Double
        If value > 1 Then
            value = Math.Round(value, 0)
        ElseIf value < -1 Then
            value = Math.Round(value, 0)
        Else
            value = Math.Round(value, 2)
        End If
        Return value
    End Function

    Private Sub Chart1_MouseMove(ByVal sender As Object, ByVal e As DravoTec.WinForms.HitTestEventArgs) Handles Chart1.MouseMove
        'fix for clear screen grab on start
        If paintFix2 Then
            paintFix2 = False
            UpdateChart()
        Else
            ' The button state is read before e is replaced by the new hit test.
            Dim mouseDown As String = e.Button.ToString
            e = Chart1.HitTest(e.AbsoluteLocation.X, e.AbsoluteLocation.Y, True)

            Select Case e.HitType
                Case DravoTec.WinForms.HitType.DataTable
                    ' The grid is editable only over a value cell; where Point is -1 it becomes
                    ' read-only.
                    If e.Point = -1 Then
                        Chart1.DataGrid.ReadOnly = True
                    Else
                        Chart1.DataGrid.ReadOnly = False
                    End If
            End Select

            Select Case e.HitType.ToString
                Case "Point"
                    ' The cursor changes only while no mouse button is pressed, so a drag keeps
                    ' its cursor.
                    If mouseDown = "None" Then
                        Chart1.Cursor = Cursors.Hand
                    End If
                Case Else
                    If mouseDown = "None" Then
                        Chart1.Cursor = Cursors.Default
                    End If
            End Select
        End If
    End Sub

    Private Sub Chart1_MouseUp(ByVal sender As Object, ByVal e As DravoTec.WinForms.HitTestEventArgs) Handles Chart1.MouseUp
        'fix for highlighting
        If Chart1.Highlight.Enabled <> _useMultipleRows Then
            Chart1.Highlight.Enabled = _useMultipleRows
        End If
        Select Case e.HitType.ToString
            Case "Point"
                ' Releasing on a point redraws the chart from the range data.
                UpdateChart()
        End Select

    End Sub

    Private Sub ForecasterControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        ' Only the first paint redraws; later paints use the chart as it is.
        If paintFix Then
            'bug fix for clear screen grab
            paintFix = False
            UpdateChart()
        End If

    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        UpdateChart()
    End Sub

    Public Sub EndEdit() Implements IForecasterControl.EndEdit
        ' Processes pending window messages so that queued events, such as a pending grid edit,
        ' run before the caller continues.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Public Property CurrencySymbol() As String Implements IForecasterControl.CurrencySymbol
        Get
            Return Chart1.Culture.NumberFormat.CurrencySymbol
        End Get
        Set(ByVal value As String)

            ' An empty or null symbol is ignored. Otherwise the chart gets a new culture of the
            ' same name with a fresh, culture-independent NumberFormatInfo holding the given
            ' symbol, so its other number settings are invariant defaults.
            If Not String.IsNullOrEmpty(value) Then
                Chart1.Culture = New CultureInfo(Chart1.Culture.Name)
                Chart1.Culture.NumberFormat = New NumberFormatInfo
                Chart1.Culture.NumberFormat.CurrencySymbol = value
            End If
        End Set
    End Property

    Private Sub Chart1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chart1.Resize
        ' Every resize rebuilds the chart data.
        UpdateChart()
    End Sub
End Class
