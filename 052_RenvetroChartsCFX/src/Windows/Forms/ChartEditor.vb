' Hosts a DravoTec WinForms chart as an editor view that draws spreadsheet ranges as laid out by a
' chart definition, and exports the result as an image blob. A Display overload stores the
' definition and range, copies its type, orientation, Y format and other settings into the chart
' through this control's properties, then picks one PopulateChart delegate that reads the range
' cells into Chart1.Data, series names and axis labels. The custom-format overload instead imports
' saved chart XML through CustomFormat, whose setter refills the data with a similar delegate
' choice, so the definition, range and orientation must be set before it runs. User edits, toolbar
' commands and format switches set IsDirty, and other changes go out through events such as
' SelectionChange, PropertyChanged and AfterViewDisplayed. The currency symbol follows the
' spreadsheet model's current workbook and replaces "$" in Y formats when a chart is displayed.
Imports System.IO
Imports Renvetro.Views
Imports System.ComponentModel
Imports Renvetro.Editor
Imports Renvetro.Data
Imports Renvetro.Tables
Imports Renvetro.Charts.Definitions
Imports Renvetro.Views.AlternateViews

Namespace Windows.Forms
''' <summary>
''' Implements the chart view, publishing and alternate-view interfaces over Chart1, with
''' measureText, uxLongTitle and uxLongTitlePanel used for the long title.
''' </summary>
Public Class ChartEditor
    Inherits UserControl
    Implements IChartView, IPublishChart, IDisplayAlternateView

#Region "Member Variables"

#Region "Events"
    Public Event AfterEditorInitialized(ByVal sender As Object) Implements IEditorView.AfterEditorInitialized
    Public Counter As Integer = 0

    Public Event Navigate(ByVal sender As Object, ByVal e As Renvetro.Views.NavigationEventArgs) Implements Renvetro.Views.INavigator.Navigate
    Public Event SelectionChange(ByVal sender As Object) Implements Renvetro.Editor.IEditorView.SelectionChange
    Public Event NotifySave(ByVal sender As Object, ByVal e As EventArgs) Implements Renvetro.Editor.IEditorView.NotifySave
    ''' <summary>
    ''' Carries the displayed definition when it is an alternate view, otherwise Nothing.
    ''' </summary>
    Public Event AfterViewDisplayed(ByVal sender As Object, ByVal e As Renvetro.Views.AlternateViews.DisplayEventArgs) Implements IDisplayAlternateView.AfterViewDisplayed
    Public Event IsDirtyChanged(ByVal sender As Object, ByVal e As EventArgs) Implements IEditorView.IsDirtyChanged
    Public Event NotifyRefresh(ByVal sender As Object, ByVal e As System.EventArgs) Implements IEditorView.NotifyRefresh
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements IEditorView.PropertyChanged
    Public Event ClearCustomFormat(ByVal sender As Object, ByVal e As EventArgs) Implements IChartView.ClearCustomFormat
    ''' <summary>
    ''' Raised before an alternate view is shown; a handler that sets Handled takes over, and the
    ''' default display is skipped.
    ''' </summary>
    Public Event DisplayAlternateView(ByVal alternateView As IAlternateView, ByVal e As System.ComponentModel.HandledEventArgs) Implements Renvetro.Views.AlternateViews.IDisplayAlternateView.DisplayAlternateView
#End Region

    ''' <summary>
    ''' Created on first read by the Commands getter; UseCustomFormat and CustomToolbarIsVisible
    ''' look up the commands named "customFormat" and "defaultFormat" in it.
    ''' </summary>
    Private _commands As Renvetro.Views.CommandCollection
    ''' <summary>
    ''' True means each row after the header is a series; after the pie check, this decides which
    ''' populate routine Display and the CustomFormat setter choose.
    ''' </summary>
    Private _useDataSeriesInRow As Boolean = True 'Used when populating the chart.
    ''' <summary>
    ''' The range that every populate routine reads its cells from; Clear sets it to Nothing.
    ''' </summary>
    Private _rangeDataSource As RangeItem
    Private _yFormat As String
    Private _useStacking As Boolean
    ''' <summary>
    ''' Format that Create exports in; the Wmf default is written as a metafile.
    ''' </summary>
    Private _imageFormat As Drawing.Imaging.ImageFormat = Drawing.Imaging.ImageFormat.Wmf
    Private _useCustomFormat As Boolean
    Private _weekAxis As DravoTec.WinForms.AxisY

    ''' <summary>
    ''' Declared WithEvents so _spreadsheetModel_PropertyChanged can follow currency symbol changes.
    ''' </summary>
    Private WithEvents _spreadsheetModel As ISpreadsheetModel = Nothing
    Private _isDirty As Boolean
    Private _cacheCustomFormat As String
    Private _currencySymbol As String = "$" 'Used to replace $ in strings when a Display occurs.
#End Region 'Member Variables
    ''' <summary>
    ''' Definition most recently passed to Display; the CustomFormat setter needs it to pick a
    ''' populate routine, and the column routine checks its ID.
    ''' </summary>
    Private _chartDefinition As ChartDefinition
#Region "Methods"

#Region "Display"
    ''' <summary>
    ''' Displays the chart definition and imports the given custom format into the Chart.
    ''' </summary>
    ''' <param name="customFormat">A string representing the custom format to be imported into the Chart</param>
    ''' <param name="chartDefinition">The defination for the chart</param>
    ''' <param name="rangeDataSource">A range that represents the values to be charted</param>
    ''' <remarks>This functionality assumes that the rangeDataSource represents the entire datasource.</remarks>
    Public Sub Display(ByVal customFormat As String, ByVal chartDefinition As ChartDefinition, ByVal rangeDataSource As RangeItem, _
     Optional ByVal title As String = Nothing) Implements IDisplayChart.Display
        _useCustomFormat = True
        _chartDefinition = chartDefinition
        Chart1.Series.Clear()
        ' Order matters from here on: the CustomFormat setter refills the chart from
        ' _chartDefinition, this range and UseDataSeriesInRow, so all three are set before the
        ' import step below.
        Me.RangeDataSource = rangeDataSource
        With chartDefinition
            Me.ChartType = .ChartType
            Me.UseDataSeriesInRow = .UseDataSeriesInRow
            ' Every "$" in the definition's format is swapped for the workbook symbol, so "$#,##0"
            ' with a symbol of "€" becomes "€#,##0".
            Me.YFormat = .YFormat.Replace("$", CurrencySymbol)
        End With
        Chart1.AxisY.Grids.Minor.TickMark = DravoTec.WinForms.TickMark.None
        ' The setter also marks the editor dirty and refills the data, so the imported layout ends
        ' up showing the current range values.
        Me.CustomFormat = customFormat 'Import the actual chart into the Chart.
        ' The title is applied after the import, so an explicit title, or else the definition's
        ' title, overwrites the text the import left in the first chart title.
        If title Is Nothing Then
            Me.Title = chartDefinition.Title
        Else
            Me.Title = title
        End If

        RaiseEvent SelectionChange(Me)

        ' Listeners receive the definition as the alternate view when it implements
        ' IAlternateView, and Nothing otherwise.
        If TypeOf (chartDefinition) Is IAlternateView Then

            RaiseEvent AfterViewDisplayed(Me, New DisplayEventArgs(CType(chartDefinition, IAlternateView)))
        Else

            RaiseEvent AfterViewDisplayed(Me, New DisplayEventArgs(Nothing))
        End If

        ' Runs last so the legend width is measured against the fully built chart.
        LegendTweak()
    End Sub 'Display

    Public Sub Display(ByVal chartDefinition As ChartDefinition, ByVal rangeDataSource As RangeItem, _
     Optional ByVal title As String = Nothing) Implements IDisplayChart.Display
        ' This overload builds the chart from the definition's own settings rather than from
        ' imported XML.
        _useCustomFormat = False
        _chartDefinition = chartDefinition
        Chart1.Series.Clear()
        Me.RangeDataSource = rangeDataSource
        Dim PopulateChart As PopulateChart
        With chartDefinition
            Me.ChartType = .ChartType
            If title Is Nothing Then
                Me.Title = .Title
            Else
                Me.Title = title
            End If
            Me.UseDataSeriesInRow = .UseDataSeriesInRow
            Me.UseLegend = .UseLegend
            Me.YFormat = .YFormat.Replace("$", CurrencySymbol)
            Me.UseStacking = .UseStacking
            ' Only the two-dimensional case turns 3D off; any other value keeps the current 3D
            ' state, which Reset turns on.
            If .Dimensions = ChartDimensionsEnum.two Then
                Me.Use3D = False
            End If
        End With

        ' Pie takes priority over orientation, gantt and bubble are reached only when
        ' UseDataSeriesInRow is False, and everything else uses columns. A line chart with series
        ' in rows uses PopulateChartDataSeriesInRows, and so would a bubble chart with series in
        ' rows.
        If ChartType = ChartTypeEnum.pie Then

            PopulateChart = AddressOf PopulateChartDataForPie
        ElseIf UseDataSeriesInRow Then

            PopulateChart = AddressOf PopulateChartDataSeriesInRows
        ElseIf ChartType = ChartTypeEnum.gantt Then
            PopulateChart = AddressOf PopulateChartDataForGantt

        ElseIf ChartType = ChartTypeEnum.bubble Then

            PopulateChart = AddressOf PopulateChartDataForBubble
        Else

            PopulateChart = AddressOf PopulateChartDataSeriesInColumns
        End If

        Chart1.AxisY.Grids.Minor.TickMark = DravoTec.WinForms.TickMark.None
        ' Old values are cleared so the populate routine starts from an empty data set.
        Chart1.Data.Clear()
        PopulateChart()
        ' Per-series galleries need the series created by the populate step, so this runs after
        ' it.
        If chartDefinition.ChartType = ChartTypeEnum.combination Then
            ApplyCombinationChartTypes(chartDefinition.CombinationChartTypes)
        End If

        ' Same notifications and legend sizing as the custom-format overload.
        RaiseEvent SelectionChange(Me)
        If TypeOf (chartDefinition) Is IAlternateView Then

            RaiseEvent AfterViewDisplayed(Me, New DisplayEventArgs(CType(chartDefinition, IAlternateView)))
        Else

            RaiseEvent AfterViewDisplayed(Me, New DisplayEventArgs(Nothing))
        End If

        LegendTweak()
    End Sub 'Display

    ''' <summary>
    ''' Gives each series of a combination chart its own gallery, with list position i matching
    ''' Chart1.Series(i). Bar series are brought to front and their type moved to the head of the
    ''' list, then line series the same way, before galleries are assigned from the reordered list.
    ''' Any exception stops the remaining assignments and returns quietly.
    ''' </summary>
    Private Sub ApplyCombinationChartTypes(ByVal chartTypes As CombinationChartTypes)
        Try
            Dim i As Integer
            ' Temporary Patch !!!!

            ' Make Pictorial bar charts front.
            For i = 0 To chartTypes.Items.Count - 1
                If chartTypes.Items(i) = ChartTypeEnum.clusterbar Then
                    ' BringToFront changes the drawing order so this series is painted over the
                    ' others.
                    Chart1.Series.Item(i).BringToFront()
                    ' The list is rebuilt as the found type followed by the rest in their previous
                    ' order, so [area, clusterbar, area] becomes [clusterbar, area, area].
                    Dim NewChartTypes As New CombinationChartTypes, ChartType As ChartTypeEnum
                    NewChartTypes.Items.Add(ChartTypeEnum.clusterbar)
                    chartTypes.Items.RemoveAt(i)
                    For Each ChartType In chartTypes.Items
                        NewChartTypes.Items.Add(ChartType)
                    Next
                    chartTypes = NewChartTypes
                End If
            Next

            ' Make point charts front.
            For i = 0 To chartTypes.Items.Count - 1
                ' The same reordering as above, for line (drawn as points). Because it runs
                ' second, these series end up in front of the type-0 series.
                If chartTypes.Items(i) = ChartTypeEnum.line Then
                    Chart1.Series.Item(i).BringToFront()
                    Dim NewChartTypes As New CombinationChartTypes, ChartType As ChartTypeEnum
                    NewChartTypes.Items.Add(ChartTypeEnum.line)
                    chartTypes.Items.RemoveAt(i)
                    For Each ChartType In chartTypes.Items
                        NewChartTypes.Items.Add(ChartType)
                    Next
                    chartTypes = NewChartTypes
                End If
            Next

            ' Temporary Patch !!!!
            For i = 0 To chartTypes.Items.Count - 1
                ' Galleries are assigned by position in the reordered list. Bar and line (points) get
                ' their own gallery; every other type is drawn as Area.
                Select Case chartTypes.Items(i)
                    Case ChartTypeEnum.clusterbar
                        Chart1.Series.Item(i).Gallery = DravoTec.WinForms.Gallery.Bar
                    Case ChartTypeEnum.line
                        Chart1.Series.Item(i).Gallery = DravoTec.WinForms.Gallery.Scatter
                    Case Else
                        Chart1.Series.Item(i).Gallery = DravoTec.WinForms.Gallery.Area
                End Select
            Next
        Catch e As Exception
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Only ChartDefinition views are handled; any other view is ignored.
    ''' </summary>
    Public Sub Display(ByVal alternateView As IAlternateView) Implements IDisplayAlternateView.Display
        If TypeOf alternateView Is ChartDefinition Then
            ' Handled starts False; a DisplayAlternateView subscriber sets it to show the view
            ' itself and skip the default display below.
            Dim ea As HandledEventArgs = New HandledEventArgs(False)

            RaiseEvent DisplayAlternateView(alternateView, ea)

            If Not ea.Handled AndAlso Not Me.SpreadsheetModel Is Nothing Then

                ' The definition names its source range, which is resolved against the current
                ' workbook; when no range comes back, nothing is displayed.
                Dim rangeDataSource As Tables.RangeItem = Me.SpreadsheetModel.CurrentWorkbook.GetRangeItem(CType(alternateView, ChartDefinition).DataSourceRange, False)
                If Not rangeDataSource Is Nothing Then
                    ' Passing Nothing as the title makes Display use the definition's own title.
                    Me.Display(CType(alternateView, ChartDefinition), rangeDataSource, Nothing)
                End If
            End If
        End If
    End Sub
#End Region
    'The functions are called based on their type (delegate)
    'This section of routines instantiates those types
#Region "ChartPopulation"
    ''' <summary>
    ''' Reads a table whose first row holds point labels from cell 1 on and whose later rows each
    ''' hold one series, with the series name in cell 0. A range of 3 rows by 4 cells gives 2 series
    ''' of 3 points, with row 1 cells 1 to 3 forming series 0.
    ''' </summary>
    Public Sub PopulateChartDataSeriesInRows()
        Chart1.Data.Series = _rangeDataSource.Rows.Count - 1
        Chart1.Data.Points = _rangeDataSource.Rows(0).Cells.Count - 1
        Dim iSeries As Integer
        Dim iPoint As Integer
        Dim iLabels As Integer
        Dim ipointLabel As Integer
        For iSeries = 1 To Chart1.Data.Series
            ' Each series gets the stacking flag individually; both loops count from 1 because row
            ' 0 and cell 0 hold labels.
            Chart1.Series(iSeries - 1).Stacked = UseStacking()
            Chart1.Series(iSeries - 1).PointLabels.Visible = False
            For iPoint = 1 To Chart1.Data.Points
                Try
                    ' A cell that can't convert to Double, such as a blank or text, is charted as
                    ' 0 rather than stopping the fill.
                    Chart1.Data(iSeries - 1, iPoint - 1) = CType(_rangeDataSource.Rows(iSeries).Cells(iPoint).Value, Double)

                Catch Except As Exception
                    Chart1.Data(iSeries - 1, iPoint - 1) = 0
                End Try
            Next
        Next
        For ipointLabel = 1 To Chart1.Data.Series
            Dim myCell As Cell = _rangeDataSource.Rows(ipointLabel).Cells(0)
            ' Formatted text is preferred so series names show as the spreadsheet displays them.
            If Not myCell.FormattedText Is Nothing Then
                Chart1.Series(ipointLabel - 1).Text = myCell.FormattedText.ToString
            Else
                Chart1.Series(ipointLabel - 1).Text = myCell.Text
            End If

        Next
        ' Labels are cleared first because Add appends, and labels from a previous chart would
        ' otherwise remain in front of the new ones.
        Chart1.AxisX.Labels.Clear()
        For iLabels = 1 To Chart1.Data.Points
            Dim myCell As Cell = _rangeDataSource.Rows(0).Cells(iLabels)
            If Not myCell.FormattedText Is Nothing Then
                Chart1.AxisX.Labels.Add(myCell.FormattedText.ToString)
            Else
                Chart1.AxisX.Labels.Add(myCell.Text)
            End If
        Next
        ' Of the populate routines, only this one applies the percentage axis rounding.
        ChartYAxisAdjustment()
    End Sub

    ''' <summary>
    ''' When the Y labels use a percent format and the axis max is at most 1, fixes the scale: a
    ''' positive minimum drops to 0, and the maximum rounds up to the next tenth, with a 0.05 step
    ''' up to 0.4 and 0.1 above. A max of 0.27 becomes 0.3 with step 0.05, and 0.45 becomes 0.5 with
    ''' step 0.1. A null custom format throws at the first check and is caught, leaving the axis
    ''' unchanged.
    ''' </summary>
    Private Sub ChartYAxisAdjustment()
        Try
            If Chart1.AxisY.LabelsFormat.CustomFormat.Contains("%") Then
                If Chart1.AxisY.Max <= 1.0 Then
                    ' AutoScale is turned off so the fixed Max and Step set below are kept.
                    Chart1.AxisY.AutoScale = False
                    If Chart1.AxisY.Min > 0 Then
                        Chart1.AxisY.Min = 0
                    End If

                    Select Case Chart1.AxisY.Max
                        Case Is <= 0.1
                            Chart1.AxisY.Max = 0.1
                            Chart1.AxisY.Step = 0.05
                        Case Is <= 0.2
                            Chart1.AxisY.Max = 0.2
                            Chart1.AxisY.Step = 0.05
                        Case Is <= 0.3
                            Chart1.AxisY.Max = 0.3
                            Chart1.AxisY.Step = 0.05
                        Case Is <= 0.4
                            Chart1.AxisY.Max = 0.4
                            Chart1.AxisY.Step = 0.05
                        Case Is <= 0.5
                            Chart1.AxisY.Max = 0.5
                            Chart1.AxisY.Step = 0.1
                        Case Is <= 0.6
                            Chart1.AxisY.Max = 0.6
                            Chart1.AxisY.Step = 0.1
                        Case Is <= 0.7
                            Chart1.AxisY.Max = 0.7
                            Chart1.AxisY.Step = 0.1
                        Case Is <= 0.8
                            Chart1.AxisY.Max = 0.8
                            Chart1.AxisY.Step = 0.1
                        Case Is <= 0.9
                            Chart1.AxisY.Max = 0.9
                            Chart1.AxisY.Step = 0.1
                        Case Else
                            Chart1.AxisY.Max = 1.0
                            Chart1.AxisY.Step = 0.1
                    End Select
                End If
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' The transposed form of the row routine: row 0 holds series names from cell 1 on, and each
    ''' later row is one point, with its label in cell 0. A range of 4 rows by 3 cells gives 2
    ''' series of 3 points, with column 1 rows 1 to 3 forming series 0.
    ''' </summary>
    Public Sub PopulateChartDataSeriesInColumns()
        Chart1.Data.Series = _rangeDataSource.Rows(0).Cells.Count - 1
        Chart1.Data.Points = _rangeDataSource.Rows.Count - 1
        Dim iSeries As Integer
        Dim iPoint As Integer
        Dim iLabels As Integer
        Dim ipointLabel As Integer
        For iSeries = 1 To Chart1.Data.Series
            Chart1.Series(iSeries - 1).Stacked = UseStacking()
            Chart1.Series(iSeries - 1).PointLabels.Visible = False
            For iPoint = 1 To Chart1.Data.Points
                ' This routine has no per-cell fallback, so a cell that can't convert to Double
                ' raises an exception out of the method.
                Chart1.Data(iSeries - 1, iPoint - 1) = _
                    CType(_rangeDataSource.Rows(iPoint).Cells(iSeries).Value, Double)
            Next
        Next
        For ipointLabel = 1 To Chart1.Data.Series
            Dim myCell As Cell = _rangeDataSource.Rows(0).Cells(ipointLabel)
            If Not myCell.FormattedText Is Nothing Then
                Chart1.Series(ipointLabel - 1).Text = myCell.FormattedText.ToString
            Else
                Chart1.Series(ipointLabel - 1).Text = myCell.Text
            End If
        Next
        Dim flagReplace As Boolean
        flagReplace = False
        ' Only the definition with ID "BreakevenAnalysis" gets "$" swapped for the currency
        ' symbol, and only in X labels that have no formatted text.
        If Not _chartDefinition Is Nothing Then
            If _chartDefinition.ID = "BreakevenAnalysis" Then
                flagReplace = True
            End If
        End If
        Chart1.AxisX.Labels.Clear()
        For iLabels = 1 To Chart1.Data.Points()
            Dim myCell As Cell = _rangeDataSource.Rows(iLabels).Cells(0)
            If Not myCell.FormattedText Is Nothing Then
                Chart1.AxisX.Labels.Add(myCell.FormattedText.ToString)
            Else
                'Replace Currency Symbol if BreakEven Analysis
                If flagReplace Then
                    Chart1.AxisX.Labels.Add(Replace(myCell.Text, "$", CurrencySymbol))
                Else
                    Chart1.AxisX.Labels.Add(myCell.Text)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Expects one row per bubble with no header row: cell 0 is the name, cell 1 the X value, and
    ''' cells 2 and 3 the values of series 0 and 1. The axis titles are fixed text. MultipleColors
    ''' gives each point its own color, which the custom legend items then copy.
    ''' </summary>
    Public Sub PopulateChartDataForBubble()
        Chart1.AllSeries.MultipleColors = True
        Chart1.Data.Series = 2
        Chart1.Data.Points = _rangeDataSource.Rows.Count

        Chart1.AxisY.Title.Text = "Growth Rate"
        Chart1.AxisX.Title.Text = "Price"
        Dim iLabels As Integer
        Dim iSeries As Integer
        Dim iPoint As Integer

        iSeries = 0
        For iPoint = 0 To Chart1.Data.Points - 1
            Chart1.Data(iSeries, iPoint) = CType(_rangeDataSource.Rows(iPoint).Cells(2).Value, Double)
        Next iPoint

        iSeries = 1
        For iPoint = 0 To Chart1.Data.Points - 1
            Chart1.Data(iSeries, iPoint) = CType(_rangeDataSource.Rows(iPoint).Cells(3).Value, Double)
        Next iPoint
        Chart1.DataGrid.XValuesAsHeaders = True

        iLabels = 0
        For iPoint = 0 To Chart1.Data.Points - 1
            ' Each point's X position comes from cell 1; iLabels just tracks iPoint.
            Chart1.Data.X(iLabels) = CType(_rangeDataSource.Rows(iPoint).Cells(1).Value, Double)
            iLabels = iLabels + 1
        Next
        Dim myLegendItemAttributes As New DravoTec.WinForms.LegendItemAttributes
        myLegendItemAttributes.Visible = False
        ' The X-axis legend entries are hidden and replaced by one custom item per row, named from
        ' cell 0. Items left by an earlier display are dropped first.
        Chart1.LegendBox.ItemAttributes(Chart1.AxisX) = myLegendItemAttributes
        Chart1.LegendBox.CustomItems.Clear()
        iLabels = 0
        For iPoint = 0 To Chart1.Data.Points - 1
            Dim ChartLegendItem As New DravoTec.WinForms.CustomLegendItem
            ChartLegendItem.Text = _rangeDataSource.Rows(iPoint).Cells(0).Value
            ' Reads the color the chart assigned to this point, so each legend entry matches its
            ' bubble.
            ChartLegendItem.Color = Chart1.Points(iLabels).Color
            Chart1.LegendBox.CustomItems.Add(ChartLegendItem)
            iLabels = iLabels + 1
        Next iPoint

    End Sub

    ''' <summary>
    ''' Builds one series with one point per row and no header row: cell 0 is the label and cell 1
    ''' the value. Any error, such as a non-numeric value, ends the fill where it stopped without a
    ''' message.
    ''' </summary>
    Public Sub PopulateChartDataForPie()

        Try
            Chart1.Data.Series = 1
            Chart1.Data.Points = _rangeDataSource.Rows.Count
            Chart1.Series(0).Stacked = UseStacking()
            Chart1.Series(0).PointLabels.Visible = False
            For iPoint As Integer = 0 To Chart1.Data.Points - 1
                Chart1.Data(0, iPoint) = CType(_rangeDataSource.Rows(iPoint).Cells(1).Value, Double)
            Next
            Chart1.AxisX.Labels.Clear()
            For iLabels As Integer = 0 To Chart1.Data.Points - 1
                Dim myCell As Cell = _rangeDataSource.Rows(iLabels).Cells(0)
                If Not myCell.FormattedText Is Nothing Then
                    Chart1.AxisX.Labels.Add(myCell.FormattedText.ToString)
                Else
                    Chart1.AxisX.Labels.Add(myCell.Text)
                End If
            Next

        Catch e As Exception
            ' Do Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Draws one bar per row after the header: cell 0 is the label, cell 1 the start as an OLE
    ''' Automation date number, and cell 2 the length in whole days. Each bar spans from YFrom
    ''' (start) to Y (end) on a date-formatted Y axis.
    ''' </summary>
    Public Sub PopulateChartDataForGantt()
        Dim MinDate As DateTime, MaxDate As DateTime
        Chart1.Data.Series = 1
        Chart1.Data.Points = _rangeDataSource.Rows.Count - 1

        ' The custom format from YFormat is removed so labels show as dates; because they are
        ' dates, Chart1_GetAxisLabel rewrites each one to its day-name initial.
        Chart1.AxisY.LabelsFormat.Format = DravoTec.WinForms.AxisFormat.Date
        Chart1.AxisY.LabelsFormat.CustomFormat = Nothing

        Chart1.AxisY.Position = DravoTec.WinForms.AxisPosition.Near
        Dim YearIndex As Integer
        Dim IntervalTemp As Date
        Dim DateTemp As Date
        Dim scaleSize As Integer

        ' Determine Max() and Min() DateTime
        Try
            ' The first pass finds the earliest start and the latest end to size the axis step.
            For YearIndex = 0 To Chart1.Data.Points - 1
                IntervalTemp = Date.FromOADate(CType(_rangeDataSource.Rows(YearIndex + 1).Cells(1).Value, Double))
                DateTemp = IntervalTemp.AddDays(CType(_rangeDataSource.Rows(YearIndex + 1).Cells(2).Value, Integer))
                If YearIndex = 0 Then
                    MinDate = IntervalTemp
                    MaxDate = DateTemp
                Else
                    If MinDate > IntervalTemp Then
                        MinDate = IntervalTemp
                    End If
                    If MaxDate < DateTemp Then
                        MaxDate = DateTemp
                    End If
                End If
            Next
            ' The span in whole months picks the step in days: up to 12 months gives 30, 13 to 36
            ' gives 90, 37 to 72 gives 180, and more gives 365. A 20-month span gives a step of
            ' 90.
            scaleSize = CType(DateDiff(DateInterval.Month, MinDate, MaxDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)
            Select Case scaleSize
                Case Is <= 12
                    Chart1.AxisY.Step = 30
                Case 12 To 36
                    Chart1.AxisY.Step = 90
                Case 36 To 72
                    Chart1.AxisY.Step = 180
                Case Is > 72
                    Chart1.AxisY.Step = 365
            End Select
        Catch Except As Exception
            ' Any conversion error in the first pass falls back to a 30-day step.
            Chart1.AxisY.Step = 30
        End Try
        Chart1.AxisY.ForceZero = False
        Dim DateFrom As DateTime
        Dim DateTo As DateTime

        Try
            For YearIndex = 0 To Chart1.Data.Points - 1
                Chart1.AxisX.Labels(YearIndex) = _
                    CType(_rangeDataSource.Rows(YearIndex + 1).Cells(0).Value, String)
                DateFrom = Date.FromOADate(CType(_rangeDataSource.Rows(YearIndex + 1).Cells(1).Value, Double))
                DateTo = DateFrom.AddDays(CType(_rangeDataSource.Rows(YearIndex + 1).Cells(2).Value, Integer))
                Chart1.Data.YFrom(0, YearIndex) = DateFrom.ToOADate
                Chart1.Data.Y(0, YearIndex) = DateTo.ToOADate
            Next
            ' Lowers the axis minimum by one unit, one day in OA date terms, so the earliest bar
            ' starts inside the axis rather than on its edge.
            Chart1.AxisY.Min = Chart1.AxisY.Min - 1
        Catch Except As Exception
        End Try


    End Sub

#End Region
#End Region 'Methods

#Region "Properties"
#Region "Commands"
    ''' <summary>
    ''' Built on first read by CommandFactory for this control, then cached; assigning a value
    ''' replaces the collection.
    ''' </summary>
    Public Property Commands() As CommandCollection Implements Renvetro.Views.IView.Commands
        Get
            If _commands Is Nothing Then
                Dim fact As New CommandFactory(Me)
                _commands = fact.CreateDefaultCollection()
            End If
            Return _commands
        End Get
        Set(ByVal Value As CommandCollection)
            _commands = Value
        End Set
    End Property
#End Region

#Region "IsDirty"
    Public Property IsDirty() As Boolean Implements Renvetro.Editor.IEditorView.IsDirty
        Get
            Return _isDirty
        End Get
        Set(ByVal Value As Boolean)
            ' True when the new value differs, so IsDirtyChanged fires only on a real change;
            ' setting True twice raises it once.
            Dim prevIsDirty As Boolean = _isDirty <> Value
            _isDirty = Value
            If prevIsDirty Then
                RaiseEvent IsDirtyChanged(Me, New EventArgs())
            End If
        End Set
    End Property
#End Region

#Region "ChartType"
    ''' <summary>
    ''' Maps between the chart's single gallery and ChartTypeEnum. Any gallery not listed reads back
    ''' as area, and any type not listed, such as combination, is drawn as Area.
    ''' </summary>
    Public Property ChartType() As ChartTypeEnum Implements IChartView.ChartType
        Get
            Select Case Chart1.Gallery
                Case DravoTec.WinForms.Gallery.Gantt
                    Return ChartTypeEnum.Gantt
                Case DravoTec.WinForms.Gallery.Bar
                    Return ChartTypeEnum.clusterbar
                Case DravoTec.WinForms.Gallery.Lines
                    Return ChartTypeEnum.line
                Case DravoTec.WinForms.Gallery.Pie
                    Return ChartTypeEnum.pie
                Case DravoTec.WinForms.Gallery.Bubble
                    Return ChartTypeEnum.Bubble
                Case Else
                    'Gallery.Area
                    Return ChartTypeEnum.area
            End Select
        End Get
        Set(ByVal Value As ChartTypeEnum)
            Select Case Value
                Case ChartTypeEnum.Gantt
                    Chart1.Gallery = DravoTec.WinForms.Gallery.Gantt
                Case ChartTypeEnum.clusterbar
                    Chart1.Gallery = DravoTec.WinForms.Gallery.Bar
                Case ChartTypeEnum.line
                    Chart1.Gallery = DravoTec.WinForms.Gallery.Lines
                Case ChartTypeEnum.pie
                    Chart1.Gallery = DravoTec.WinForms.Gallery.Pie
                Case ChartTypeEnum.Bubble
                    Chart1.Gallery = DravoTec.WinForms.Gallery.Bubble
                Case Else
                    Chart1.Gallery = DravoTec.WinForms.Gallery.Area
            End Select
        End Set
    End Property
#End Region

#Region "UseLegend"
    Public Property UseLegend() As Boolean Implements IChartView.UseLegend
        Get
            Return Chart1.LegendBox.Visible
        End Get
        Set(ByVal Value As Boolean)
            Chart1.LegendBox.Visible = Value
        End Set
    End Property
#End Region

#Region "UseDataSeriesInRow"
    Public Property UseDataSeriesInRow() As Boolean Implements IChartView.UseDataSeriesInRow
        Get
            Return _useDataSeriesInRow
        End Get
        Set(ByVal Value As Boolean)
            _useDataSeriesInRow = Value
        End Set
    End Property
#End Region

#Region "YFormat"
    Public Property YFormat() As String Implements IChartView.YFormat
        Get
            Return _yFormat
        End Get
        Set(ByVal Value As String)
            ' Also written straight to the Y axis label format, which ChartYAxisAdjustment checks
            ' for "%".
            _yFormat = Value
            Chart1.AxisY.LabelsFormat.CustomFormat = Value
        End Set
    End Property
#End Region

#Region "UseStacking"
    Public Property UseStacking() As Boolean Implements IChartView.UseStacking
        Get
            Return _useStacking
        End Get
        Set(ByVal Value As Boolean)
            ' Only stored here; the populate routines copy it onto each series they fill.
            _useStacking = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Range Represents the Datasource for the chart currently displayed.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RangeDataSource() As ITableRange Implements IChartView.RangeDataSource
        Get
            Return _rangeDataSource
        End Get
        Set(ByVal Value As ITableRange)
            ' Only a RangeItem or Nothing can be stored; any other ITableRange fails the cast.
            _rangeDataSource = CType(Value, RangeItem)
        End Set
    End Property

    Private _title As String
    ''' <summary>
    ''' Gets or sets the Title displayed in the chart's Header or in the LongTitle
    ''' Panel (if the native title bar isn't wide enough)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Title() As String Implements IChartView.Title
        Get
            Return _title
        End Get
        Set(ByVal Value As String)
            ' The text goes to the first chart title when one exists, and always to measureText
            ' and uxLongTitle, which back the long-title panel.
            _title = Value
            If Chart1.Titles.Count > 0 Then
                Chart1.Titles(0).Text = Value
                Chart1.Titles(0).PlotAreaOnly = False
            End If
            measureText.Text = Value
            uxLongTitle.Text = Value
        End Set
    End Property

    Public Sub Clear() Implements IDisplayChart.Clear
        ' Drops only the data range; what the chart currently shows is left untouched.
        _rangeDataSource = Nothing
    End Sub

#Region "NavigationHandler"
    Public Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Implements Renvetro.Views.INavigationObserver.NavigationHandler
        'Not Used
    End Sub
#End Region

#Region "Save"
    Public Sub Save() Implements Renvetro.Editor.IEditorView.Save
        ' Only raises NotifySave; subscribers do the actual saving.
        RaiseEvent NotifySave(Me, New System.EventArgs)
    End Sub
#End Region

    ''' <summary>
    ''' Exports Chart1 into a memory stream in the chosen image format and wraps it in a BlobItem
    ''' with a matching extension. Wmf is written as a metafile and Bmp as a bitmap; any other
    ''' format is exported as a bitmap and converted by ImageHelper.ConvertBitmap.
    ''' </summary>
    Public Function Create() As BlobItem Implements IPublishChart.Create
        Dim stream As System.IO.Stream
        Dim exportStream As Stream = New MemoryStream
        Select Case ImageFormat.ToString
            Case "Wmf"
                Chart1.Export(DravoTec.WinForms.FileFormat.Metafile, exportStream)
                stream = exportStream
            Case "Bmp"
                Chart1.Export(DravoTec.WinForms.FileFormat.Bitmap, exportStream)
                stream = exportStream
            Case Else
                Chart1.Export(DravoTec.WinForms.FileFormat.Bitmap, exportStream)
                stream = Renvetro.Editor.ImageHelper.ConvertBitmap(exportStream, ImageFormat)
        End Select
        ' Lets pending window messages run before the blob is built.
        Application.DoEvents()

        Dim blob As New BlobItem(stream)
        ' The extension is the lowercase format name, so Png gives "png", except Jpeg, which gives
        ' "jpg".
        Select Case ImageFormat.ToString
            Case "Jpeg"
                blob.Extension = "jpg"
            Case Else
                blob.Extension = LCase(ImageFormat.ToString)
        End Select
        Return blob
    End Function

#Region "ImageFormat"
    Public Property ImageFormat() As System.Drawing.Imaging.ImageFormat Implements IPublishChart.ImageFormat
        Get
            Return _imageFormat
        End Get
        Set(ByVal Value As System.Drawing.Imaging.ImageFormat)
            _imageFormat = Value
        End Set
    End Property
#End Region

#Region "UseCustomFormat"
    Public Property UseCustomFormat() As Boolean Implements IChartView.UseCustomFormat
        Get
            Return _useCustomFormat
        End Get
        Set(ByVal value As Boolean)
            ' Listeners hear the change first. Turning the mode off runs "defaultFormat" when that
            ' command exists, and turning it on runs "customFormat" when present. Afterwards
            ' SelectionChange is raised and the editor is marked dirty.
            _useCustomFormat = value
            OnPropertyChanged(Me, New PropertyChangedEventArgs("UseCustomFormat"))
            If Commands.Contains("defaultFormat") AndAlso Not value Then
                Commands.Item("defaultFormat").Execute()
            ElseIf Commands.Contains("customFormat") Then
                If value Then
                    Commands.Item("customFormat").Execute()
                End If
            End If
            RaiseEvent SelectionChange(Me)
            IsDirty = True
        End Set
    End Property
#End Region

    Public Sub OnSelectionChange(ByVal sender As Object)
        RaiseEvent SelectionChange(Me)
    End Sub

#Region "SpreadsheetModel"
    Public Property SpreadsheetModel() As ISpreadsheetModel Implements IDisplayChart.SpreadsheetModel
        Get
            Return _spreadsheetModel
        End Get
        Set(ByVal Value As ISpreadsheetModel)
            ' Assigning a model also takes its current workbook's currency symbol; assigning
            ' Nothing keeps the last symbol.
            _spreadsheetModel = Value
            If Not Value Is Nothing Then
                CurrencySymbol = Value.CurrentWorkbook.CurrencySymbol
            End If
        End Set
    End Property
#End Region

#Region "OnNavigate"
    Public Sub OnNavigate(ByVal sender As Object, ByVal e As Renvetro.Views.NavigationEventArgs) Implements IObserver.OnNavigate
        RaiseEvent Navigate(sender, e)
    End Sub
#End Region

#Region "Use3D"
    Public Property Use3D() As Boolean Implements IChartView.Use3D
        Get
            Return Chart1.View3D.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Chart1.View3D.Enabled = Value
        End Set
    End Property
#End Region


#Region "ChartColors"
    ''' <summary>
    ''' Maps the chart palette name to a number from 1 to 10; no palette or an unknown name reads as
    ''' 1.
    ''' </summary>
    Public Property ChartColors() As Double Implements IChartView.ChartColors
        Get
            If Chart1.Palette Is Nothing Then
                Return 1
            End If
            Select Case Chart1.Palette
                Case "Default"
                    Return 1
                Case "Schemes.Colorful"
                    Return 2
                Case "Nature.Sky"
                    Return 3
                Case "DravoTec6.EarthTones"
                    Return 4
                Case "DravoTec6.ModernBusiness"
                    Return 5
                Case "Schemes2.Brown Sugar"
                    Return 6
                Case "Schemes.Professional"
                    Return 7
                Case "Schemes3.Sand & Sky"
                    Return 8
                Case "Schemes.Simple"
                    Return 9
                Case "HighContrast"
                    Return 10
                Case Else
                    Return 1
            End Select
        End Get
        Set(ByVal Value As Double)
            Dim bgAttributes As DravoTec.WinForms.Adornments.SolidBackground

            ' Any value outside 2 to 10, including 1 and fractions like 2.5, selects the Default
            ' palette.
            Select Case Value
                Case 2
                    Chart1.Palette = "Schemes.Colorful"
                Case 3
                    Chart1.Palette = "Nature.Sky"
                Case 4
                    Chart1.Palette = "DravoTec6.EarthTones"
                Case 5
                    Chart1.Palette = "DravoTec6.ModernBusiness"
                Case 6
                    Chart1.Palette = "Schemes2.Brown Sugar"
                Case 7
                    Chart1.Palette = "Schemes.Professional"
                Case 8
                    Chart1.Palette = "Schemes3.Sand & Sky"
                Case 9
                    Chart1.Palette = "Schemes.Simple"
                Case 10
                    Chart1.Palette = "HighContrast"
                Case Else
                    Chart1.Palette = "Default"
            End Select
            ' Every palette change also resets the background and plot area to plain white.
            bgAttributes = New DravoTec.WinForms.Adornments.SolidBackground
            bgAttributes.Color = Color.White
            Chart1.Background = bgAttributes
            Chart1.PlotAreaColor = Color.White

        End Set
    End Property
#End Region


#Region "LegendFont"
    Public Property LegendFont() As Drawing.Font Implements IChartView.LegendFont
        Get
            Return Chart1.LegendBox.Font
        End Get
        Set(ByVal Value As Drawing.Font)
            Chart1.LegendBox.Font = Value
        End Set
    End Property
#End Region

#Region "TitleFont"
    Public Property TitleFont() As Drawing.Font Implements IChartView.TitleFont
        Get
            If Chart1.Titles.Count > 0 Then
                Return Chart1.Titles(0).Font
            End If
            Return Nothing
        End Get
        Set(ByVal Value As Drawing.Font)
            ' Does nothing when there is no title. measureText takes the font, and the long-title
            ' label and panel take its height, the panel 5 pixels more.
            If Chart1.Titles.Count > 0 Then
                Chart1.Titles(0).Font = Value
                measureText.Font = Value
                uxLongTitle.Font = Value
                uxLongTitle.Height = measureText.Height
                uxLongTitlePanel.Height = measureText.Height + 5
            End If
        End Set
    End Property
#End Region

#Region "XLabelsFont"
    Public Property XLabelsFont() As Drawing.Font Implements IChartView.XLabelsFont
        Get
            Return Chart1.AxisX.Font
        End Get
        Set(ByVal Value As Drawing.Font)
            Chart1.AxisX.Font = Value
        End Set
    End Property
#End Region

#Region "YLabelsFont"
    Public Property YLabelsFont() As Drawing.Font Implements IChartView.YLabelsFont
        Get
            Return Chart1.AxisY.Font
        End Get
        Set(ByVal Value As Drawing.Font)
            Chart1.AxisY.Font = Value
        End Set
    End Property
#End Region

#Region "OnPropertyChanged"
    ''' <summary>
    ''' Forwards any property change, including this control's own UseCustomFormat and
    ''' CurrencySymbol notices, to PropertyChanged listeners.
    ''' </summary>
    Public Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements IObserver.OnPropertyChanged
        RaiseEvent PropertyChanged(sender, e)
    End Sub
#End Region

#Region "OnClearCustomFormat"
    Public Sub OnClearCustomFormat(ByVal sender As Object, ByVal e As EventArgs) Implements IChartView.OnClearCustomFormat
        RaiseEvent ClearCustomFormat(sender, e)
    End Sub
#End Region

#Region "CustomFormat"
    Public Property CustomFormat() As String Implements IChartView.CustomFormat
        Get
            Dim memoryStream As New MemoryStream
            ' Exports the chart as DravoTec XML. This is the string the setter imports.
            Chart1.Export(DravoTec.WinForms.FileFormat.Xml, memoryStream)
            memoryStream.Position = 0
            Dim reader As New StreamReader(memoryStream)
            Return reader.ReadToEnd
        End Get
        Set(ByVal Value As String)
            ' Imports chart XML from a string by way of a temporary file that is deleted
            ' afterwards. After the import, the data is refilled from the current range with the
            ' same choice as Display, except that there is no bubble branch, so a bubble chart in
            ' columns takes the column routine. Any failure, including no chart definition yet, is
            ' caught and leaves the chart as far as it got.
            Try
                Dim showOFF3D As Boolean = False
                ' When the XML has no "VIEW3D" text, 3D is switched off after the import.
                If Not Value.Contains("VIEW3D") Then
                    showOFF3D = True
                End If
                IsDirty = True

                'Call the base import routine to set the chart to match original chart.
                Dim tempFile As String = My.Computer.FileSystem.GetTempFileName
                My.Computer.FileSystem.WriteAllText(tempFile, Value, False)
                Chart1.Import(DravoTec.WinForms.FileFormat.Xml, tempFile)
                My.Computer.FileSystem.DeleteFile(tempFile)

                ' Read before refilling, because the row, column and pie routines hide point
                ' labels on the series they fill; the flag is restored at the end.
                Dim isPointLablesAreVisible As Boolean = Chart1.AllSeries.PointLabels.Visible
                If showOFF3D Then
                    Me.Use3D = False
                End If

                Dim PopulateChart As PopulateChart

                If _chartDefinition.ChartType = ChartTypeEnum.pie Then
                    PopulateChart = AddressOf PopulateChartDataForPie
                ElseIf UseDataSeriesInRow Then
                    PopulateChart = AddressOf PopulateChartDataSeriesInRows
                ElseIf _chartDefinition.ChartType = ChartTypeEnum.gantt Then
                    PopulateChart = AddressOf PopulateChartDataForGantt
                Else
                    PopulateChart = AddressOf PopulateChartDataSeriesInColumns
                End If
                Chart1.Data.Clear()
                PopulateChart()
                If isPointLablesAreVisible Then Chart1.AllSeries.PointLabels.Visible = True
            Catch E As Exception

            End Try
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Exposes Chart1 itself so callers can reach chart options that this class has no property
    ''' for.
    ''' </summary>
    Public ReadOnly Property InternalImplementationObject() As Object Implements IChartView.InternalImplementationObject
        Get
            Return Chart1
        End Get
    End Property

    Private Sub Chart1_ChangedByUser(ByVal sender As Object, ByVal e As DravoTec.WinForms.ChangedByUserEventArgs) Handles Chart1.ChangedByUser
        ' Any change the user makes through the chart's own UI marks the editor dirty.
        IsDirty = True
    End Sub

    Public Overrides Property ContextMenuStrip() As System.Windows.Forms.ContextMenuStrip
        Get
            Return Chart1.ContextMenuStrip
        End Get
        Set(ByVal value As System.Windows.Forms.ContextMenuStrip)
            MyBase.ContextMenuStrip = value
        End Set
    End Property

    Private Sub Chart1_GetAxisLabel(ByVal sender As Object, ByVal e As DravoTec.WinForms.AxisLabelEventArgs) Handles Chart1.GetAxisLabel
        Dim Result As Date
        ' A Y-axis label in a date format is parsed as a date in the current culture and replaced
        ' by the first letter of its day name, so Monday becomes "M". Number, currency and
        ' percentage labels are left as they are.
        If TypeOf e.Axis Is DravoTec.WinForms.AxisY AndAlso e.Axis.LabelsFormat.IsDate Then
            Result = DateTime.Parse(e.Text)
            e.Text = Result.DayOfWeek.ToString.Substring(0, 1)
        End If
        ' The week number is (day of year − 1) / 7 + 1, rounded by CInt; day 15 gives 3, so the
        ' label reads "Week 3, " followed by the year.
        If e.Axis Is _weekAxis AndAlso e.Text.Length <> 0 Then
            Result = DateTime.Parse(e.Text)
            Dim Cnt As Integer = CInt(((Result.DayOfYear - 1) / 7) + 1)
            e.Text = "Week " & Cnt.ToString() & ", " & Result.Year.ToString
        End If

    End Sub

#Region "EventHooks"
    Private Sub Chart1_InternalCommand(ByVal sender As Object, ByVal e As DravoTec.WinForms.CommandUIEventArgs) Handles Chart1.InternalCommand
        'Used On Chart Toolbar So set Me.IsDirty True
        Me.IsDirty = True
    End Sub

    Private Sub Chart1_MouseClick(ByVal sender As Object, ByVal e As DravoTec.WinForms.HitTestEventArgs) Handles Chart1.MouseClick
        ' Right clicks are marked handled so the chart does no further processing of them.
        If (e.Button = System.Windows.Forms.MouseButtons.Right) Then e.Handled = True
    End Sub

#End Region

#Region "UseDataGrid"
    Public Property UseDataGrid() As Boolean Implements Renvetro.Charts.IChartView.UseDataGrid
        Get
            Return Chart1.DataGrid.Visible
        End Get
        Set(ByVal Value As Boolean)
            Chart1.DataGrid.Visible = Value
        End Set
    End Property
#End Region

    Private Sub _spreadsheetModel_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _spreadsheetModel.PropertyChanged
        ' Keeps CurrencySymbol in step with the workbook whenever the model reports a change.
        If e.PropertyName = "CurrencySymbol" Then
            CurrencySymbol = SpreadsheetModel.CurrentWorkbook.CurrencySymbol
        End If
    End Sub

    Public Property CurrencySymbol() As String Implements Renvetro.Charts.IChartView.CurrencySymbol, Renvetro.Charts.IPublishChart.CurrencySymbol
        Get
            Return _currencySymbol
        End Get
        Set(ByVal Value As String)
            ' Stored and announced through PropertyChanged; a Y format already built keeps its old
            ' symbol until the next Display.
            _currencySymbol = Value
            OnPropertyChanged(Me, New PropertyChangedEventArgs("CurrencySymbol"))
        End Set
    End Property

#End Region
#Region "Chart Formating"
    ''' <summary>
    ''' Restores the library defaults, then reapplies this editor's look: a title matching
    ''' IsTitleVisible, 3D on at 30° by 30° with depth 100, a borderless transparent legend and no
    ''' chart border.
    ''' </summary>
    Public Sub Reset() Implements IDisplayChart.Reset

        'Reset formatting and custom format when dataset changes
        Chart1.Reset()

        ' After the reset, the title is recreated or removed to match IsTitleVisible.
        If IsTitleVisible And Chart1.Titles.Count = 0 Then
            Chart1.Titles.Add(New DravoTec.WinForms.TitleDockable("Chart Title"))
            Chart1.Titles.Item(0).Font = New Font("Arial", 10, FontStyle.Bold)
        ElseIf Not IsTitleVisible And Chart1.Titles.Count > 0 Then
            Chart1.Titles.Clear()
        End If
        With Chart1.View3D
            .Enabled = True
            .AngleX = 30
            .AngleY = 30
            .Cluster = False
            .Rotated = False
            .Depth = 100
        End With
        With Chart1.LegendBox
            .BackColor = Color.Transparent
            .Border = DravoTec.WinForms.DockBorder.None

        End With
        Chart1.Border = New DravoTec.WinForms.Adornments.SimpleBorder(DravoTec.WinForms.Adornments.SimpleBorderType.None, _
                         Color.Transparent)
    End Sub
#End Region
    Public Sub Update() Implements IObserver.Update

    End Sub
    Private Sub Chart1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chart1.Resize
        ' The legend cap depends on the chart width, so it is reapplied on every resize.
        LegendTweak()
    End Sub
    ''' <summary>
    ''' Caps the legend at 40% of the chart width. The size is recomputed first; a wider legend is
    ''' set to the cap, otherwise autosize is turned on, the size is recomputed again and the cap is
    ''' checked once more. For a 500-pixel chart the cap is 200.
    ''' </summary>
    Private Sub LegendTweak()
        Chart1.UpdateSizeNow()
        Chart1.Refresh()
        If Not Chart1.LegendBox.Width <= CInt(0.4 * Chart1.Width) Then
            Chart1.LegendBox.Width = CInt(0.4 * Chart1.Width)
        Else
            Chart1.LegendBox.AutoSize = True
            Chart1.UpdateSizeNow()
            If Not Chart1.LegendBox.Width <= CInt(0.4 * Chart1.Width) Then
                Chart1.LegendBox.Width = CInt(0.4 * Chart1.Width)
            End If
        End If
    End Sub
#Region "xmlSerialization"
    Public Property Dimensions() As ChartDimensionsEnum Implements IChartView.Dimensions
        Get
            ' Reads two when 3D is off and three when it is on; setting two turns 3D off, and any
            ' other value turns it on.
            Select Case Use3D
                Case False
                    Return ChartDimensionsEnum.two
                Case True
                    Return ChartDimensionsEnum.three
            End Select
        End Get
        Set(ByVal Value As ChartDimensionsEnum)
            Select Case Value
                Case ChartDimensionsEnum.two
                    Use3D = False
                Case Else
                    Use3D = True
            End Select

        End Set
    End Property
#End Region

#Region "Title"
    Private _isTitleVisible As Boolean = True
    Public Property IsTitleVisible() As Boolean Implements IChartView.IsTitleVisible
        Get
            Return _isTitleVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Turning the title off removes all chart titles; turning it on adds a default "Chart
            ' Title" in bold Arial 10 only when none exists.
            _isTitleVisible = Value
            If Not _isTitleVisible Then
                Chart1.Titles.Clear()
            ElseIf IsTitleVisible And Chart1.Titles.Count = 0 Then
                Chart1.Titles.Add(New DravoTec.WinForms.TitleDockable("Chart Title"))
                Chart1.Titles.Item(0).Font = New Font("Arial", 10, FontStyle.Bold)
            End If
        End Set
    End Property
#End Region

#Region "CustomToolbarIsVisible"
    Public Property CustomToolbarIsVisible() As Boolean Implements Renvetro.Charts.IChartView.CustomToolbarIsVisible
        Get
            Return Chart1.ToolBar.Visible
        End Get
        Set(ByVal Value As Boolean)
            Chart1.ToolBar.Visible = Value
            ' The visibility is mirrored onto the "customFormat" command when it is a
            ' ChartCommand.
            If Commands.Contains("customFormat") Then
                If TypeOf Commands.Item("customFormat") Is ChartCommand Then
                    CType(Commands.Item("customFormat"), ChartCommand).CustomToolbarIsVisible = Value
                End If
            End If
        End Set
    End Property
#End Region

    Public ReadOnly Property LongTitlePanel() As System.Windows.Forms.Panel Implements IChartView.LongTitlePanel
        Get
            Return uxLongTitlePanel
        End Get
    End Property

#Region "BackColor"
    Private Sub ChartEditor_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        ' Both long-title controls take the chart's plot-area color rather than this control's new
        ' BackColor, so the panel matches the chart.
        uxLongTitlePanel.BackColor = Chart1.PlotAreaColor
        uxLongTitle.BackColor = Chart1.PlotAreaColor
    End Sub
#End Region

#Region "LongTitlePanel"
    Private Sub uxLongTitlePanel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxLongTitlePanel.VisibleChanged
        ' Recolored whenever the panel is shown, since ChartColors may have changed the plot-area
        ' color while it was hidden.
        If uxLongTitlePanel.Visible Then
            uxLongTitlePanel.BackColor = Chart1.PlotAreaColor
            uxLongTitle.BackColor = Chart1.PlotAreaColor
        End If
    End Sub
#End Region
    ''' <summary>
    ''' The signature shared by the populate routines; Display and the CustomFormat setter pick one
    ''' and call it after clearing Chart1.Data.
    ''' </summary>
    Public Delegate Sub PopulateChart()
End Class
End Namespace
