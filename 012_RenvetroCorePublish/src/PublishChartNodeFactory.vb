Imports Renvetro.Charts
Imports Renvetro.Charts.Definitions
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Publish
Imports Renvetro.Tables
Imports Renvetro.Views.AlternateViews

''' <summary>
''' Draws a chart item from its table range through the chart publisher, in the plan's chart
''' settings, and keeps the picture in a chart node. The 2nd-year, actual and variance views are
''' the chart's alternate views whose ID holds that word, published when the section asks for them.
''' </summary>
Public Class PublishChartNodeFactory
  Inherits PublishNodeFactory
  Implements IPublishNodeAlternateViewFactory

  ''' <summary>
  ''' These fields are set by the constructor; chart ranges are read from the current workbook of
  ''' SpreadsheetModel.
  ''' </summary>
  Public SpreadsheetModel As ISpreadsheetModel
  Public ChartDefinitions As ChartDefinitions
  ''' <summary>
  ''' CreateChartNode casts PublishChart to IDisplayChart, and chart settings are applied only when
  ''' it is an IChartView as well.
  ''' </summary>
  Public PublishChart As IPublishChart
  Public ChartSettingsWrapper As ChartSettingsWrapper

  Public Sub New(ByVal id As String, ByVal spreadsheetModel As ISpreadsheetModel, _
      ByVal chartDefinitions As ChartDefinitions, ByVal publishChart As IPublishChart, _
      ByVal chartSettingsWrapper As ChartSettingsWrapper)
    MyBase.New(id)
    Me.SpreadsheetModel = spreadsheetModel
    Me.ChartDefinitions = chartDefinitions
    Me.PublishChart = publishChart
    Me.ChartSettingsWrapper = chartSettingsWrapper
  End Sub

  ''' <summary>
  ''' Gives Nothing when the chart has no definition or cannot be drawn.
  ''' </summary>
  Public Overrides Function CreatePublishNode(ByVal item As IDataItem) As PublishNode
    ' Any exception gives Nothing: a missing definition, an item that is not an ITitle, or a
    ' failed draw.
    Try
      Dim id As String = item.ID
      Return CreateChartNode(item, ChartDefinitions(id), CType(item, ITitle).Title)
    Catch
      Return Nothing
    End Try
  End Function

  Private Function CreateChartNode(ByVal item As IDataItem, ByVal chartDef As ChartDefinition, ByVal title As String) As PublishChartNode
    ' An item that is not a ChartItem is still drawn, with no custom format and the plan's colour
    ' set.
    Dim chartItem As ChartItem = TryCast(item, ChartItem)
    Dim node As New PublishChartNode(item.ID, title, item.GetType.Name)
    Dim range As RangeItem = SpreadsheetModel.CurrentWorkbook.GetRangeItem(chartDef.DataSourceRange, False)
    ' Settings go onto the shared PublishChart before Display, so each chart is drawn in the
    ' plan's settings and not in those left by the chart before it.
    ApplyChartSettings(chartItem)
    Dim display As IDisplayChart = CType(PublishChart, IDisplayChart)
    ' The item's custom format is used only when it is switched on and not empty.
    If chartItem IsNot Nothing AndAlso chartItem.UseCustomFormat AndAlso Not String.IsNullOrEmpty(chartItem.CustomFormat) Then
      display.Display(chartItem.CustomFormat, chartDef, range, title)
    Else
      display.Display(chartDef, range, title)
    End If
    ' Create turns what was just displayed into the node's picture, so it must come after Display.
    node.Image = PublishChart.Create()
    Return node
  End Function

  Private Sub ApplyChartSettings(ByVal chartItem As ChartItem)
    ' Without settings, or when the publisher is not an IChartView, the publisher keeps whatever
    ' state it already has.
    If ChartSettingsWrapper Is Nothing OrElse Not TypeOf PublishChart Is IChartView Then Exit Sub
    With CType(PublishChart, IChartView)
      ' Reset clears what an earlier chart set before the plan's settings are applied.
      .Reset()
      .Use3D = ChartSettingsWrapper.Use3D
      ' An item left on DefaultColors takes the plan's colour set; any other set chosen on the
      ' item overrides it. Val turns the chosen value into a number.
      If chartItem Is Nothing OrElse chartItem.ChartColorSet = ChartItem.ChartColorSets.DefaultColors Then
        .ChartColors = Val(ChartSettingsWrapper.ChartColors)
      Else
        .ChartColors = Val(chartItem.ChartColorSet)
      End If
      .LegendFont = ChartSettingsWrapper.LegendFont.Font
      .TitleFont = ChartSettingsWrapper.TitleFont.Font
      .XLabelsFont = ChartSettingsWrapper.XLabelsFont.Font
      .YLabelsFont = ChartSettingsWrapper.YLabelsFont.Font
    End With
  End Sub

  Public Function CreatePublishNode2ndYear(ByVal item As IDataItem, ByVal publishSectionNode As PublishSectionNode) As PublishNode Implements IPublishNodeAlternateViewFactory.CreatePublishNode2ndYear
    ' Each alternate view is published only when its section asks for it; otherwise the result is
    ' Nothing.
    If Not publishSectionNode.Include2ndYearCharts Then Return Nothing
    Return CreatePublishNodeAlternateView(item, "2ndYear")
  End Function

  Public Function CreatePublishNodeActual(ByVal item As IDataItem, ByVal publishSectionNode As PublishSectionNode) As PublishNode Implements IPublishNodeAlternateViewFactory.CreatePublishNodeActual
    If Not publishSectionNode.IncludeActualCharts Then Return Nothing
    Return CreatePublishNodeAlternateView(item, "Actual")
  End Function

  Public Function CreatePublishNodeVariance(ByVal item As IDataItem, ByVal publishSectionNode As PublishSectionNode) As PublishNode Implements IPublishNodeAlternateViewFactory.CreatePublishNodeVariance
    If Not publishSectionNode.IncludeVarianceCharts Then Return Nothing
    Return CreatePublishNodeAlternateView(item, "Variance")
  End Function

  Private Function CreatePublishNodeAlternateView(ByVal item As IDataItem, ByVal alternateViewID As String) As PublishNode
    Try
      Dim baseDef As ChartDefinition = ChartDefinitions(item.ID)
      Dim chartDef As ChartDefinition = Nothing
      Dim baseView As IAlternateView = TryCast(baseDef, IAlternateView)
      If baseView IsNot Nothing AndAlso baseView.AlternateViews IsNot Nothing Then
        ' Every alternate view whose ID contains the word is a match, so when several IDs contain
        ' it, the last in the list wins.
        For Each av As IAlternateView In baseView.AlternateViews
          If av.ID.Contains(alternateViewID) Then chartDef = CType(av, ChartDefinition)
        Next
      End If
      If chartDef Is Nothing Then Return Nothing
      Dim node As PublishChartNode = CreateChartNode(item, chartDef, _
        Replace(chartDef.TitleOriginal, "#title#", CType(item, ITitle).Title))
      ' Only the 2nd-year view is flagged as such on the node.
      node.Is2ndYear = (alternateViewID = "2ndYear")
      Return node
    Catch
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Chart nodes take nothing from the section node.
  ''' </summary>
  Public Overrides Sub ApplySectionProperties(ByVal node As PublishSectionNode)
    ' nothing to apply
  End Sub

End Class
