Imports Renvetro.Charts
Imports Renvetro.Charts.Definitions
Imports Renvetro.Data.Fenbetix

''' <summary>
''' Shows the plan's charts outside the chart editor (dashboards).
''' </summary>
Public Module ChartHelper

    ''' <summary>
    ''' Draws the chart whose definition has this id into the view, from the table range the
    ''' definition names, in the plan's chart settings, with the chart item's title and custom
    ''' format where the plan holds such an item. No id clears the view.
    ''' </summary>
    Public Sub ShowChart(ByVal Document As Renvetro.Document.IDocument, ByVal ChartId As String, ByVal Chart As IChartView)
        Dim Display As IDisplayChart = CType(Chart, IDisplayChart)
        If String.IsNullOrEmpty(ChartId) Then
            Display.Clear()
            Exit Sub
        End If
        Dim Plan As Renvetro.Document.Fenbetix.IPlanDocument = CType(Document, Renvetro.Document.Fenbetix.IPlanDocument)
        Dim Model As Renvetro.Tables.ISpreadsheetModel = Plan.SpreadsheetModel
        Display.SpreadsheetModel = Model
        Dim Definition As ChartDefinition = Plan.ChartDefinitions(ChartId)
        Dim Range As Renvetro.Tables.RangeItem = Model.CurrentWorkbook.GetRangeItem(Definition.DataSourceRange, False)
        Dim Item As ChartItem = TryCast(Document.ContentModel.Data.DataGroups.GetDataItem(ChartId, True), ChartItem)

        If Document.ContentModel.Data.SettingGroups.Contains("ChartSettings") Then
            Dim Settings As New ChartSettingsWrapper(Document.ContentModel.Data.SettingGroups("ChartSettings"))
            Display.Reset()
            Chart.Use3D = Settings.Use3D
            ' The item's own colour set wins over the plan's.
            If Item Is Nothing OrElse Item.ChartColorSet = ChartItem.ChartColorSets.DefaultColors Then
                Chart.ChartColors = Val(Settings.ChartColors)
            Else
                Chart.ChartColors = Val(Item.ChartColorSet)
            End If
            Chart.LegendFont = Settings.LegendFont.Font
            Chart.TitleFont = Settings.TitleFont.Font
            Chart.XLabelsFont = Settings.XLabelsFont.Font
            Chart.YLabelsFont = Settings.YLabelsFont.Font
        End If

        If Item Is Nothing Then
            Display.Display(Definition, Range)
        ElseIf Item.UseCustomFormat AndAlso Not String.IsNullOrEmpty(Item.CustomFormat) Then
            Display.Display(Item.CustomFormat, Definition, Range, Item.Title)
        Else
            Display.Display(Definition, Range, Item.Title)
        End If
    End Sub

End Module
