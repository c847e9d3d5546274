Imports Renvetro.Charts.Definitions
Imports Renvetro.Views.AlternateViews

Namespace Renvetro.Core.Editor.Charts

Partial Public Class ChartEditorController

    ''' <summary>
    ''' Shows the chart whose definition has this key, drawn from the table range the definition
    ''' names, in the plan's chart settings and the item's custom format when it uses one. An
    ''' alternate view given is shown instead and kept, so that the item shows it again until
    ''' another view of its group is chosen.
    ''' </summary>
    Private Sub DisplayChartView(ByVal key As String, ByVal alternateView As IAlternateView)
        If ChartDefinitions Is Nothing OrElse _chartItem Is Nothing Then Return
        Dim chartDef As ChartDefinition
        If alternateView IsNot Nothing Then
            chartDef = CType(alternateView, ChartDefinition)
        ElseIf _cachedAlternateViewDefinition IsNot Nothing AndAlso _chartItem.ID = _cachedAlternateViewDefinition.AlernateViewGroupID Then
            chartDef = CType(_cachedAlternateViewDefinition, ChartDefinition)
        Else
            chartDef = ChartDefinitions(key)
        End If
        If chartDef Is Nothing Then Throw New Exception("ChartDefinition not defined for chart " & key)
        _cachedAlternateViewDefinition = TryCast(chartDef, IAlternateView)

        Dim range As Renvetro.Tables.RangeItem = SpreadsheetModel.CurrentWorkbook.GetRangeItem(chartDef.DataSourceRange, False)
        _ignoreChartViewPropertyChanged = True
        Try
            ApplyChartSettings()
            If _chartItem.UseCustomFormat AndAlso Not String.IsNullOrEmpty(_chartItem.CustomFormat) Then
                _displayChart.Display(_chartItem.CustomFormat, chartDef, range, _chartItem.Title)
            Else
                _displayChart.Display(chartDef, range, _chartItem.Title)
            End If
            _chartView.UseCustomFormat = _chartItem.UseCustomFormat
        Finally
            _ignoreChartViewPropertyChanged = False
        End Try
    End Sub

End Class
End Namespace
