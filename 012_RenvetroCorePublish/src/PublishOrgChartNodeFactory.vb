Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Publish
Imports Renvetro.TreeCharts

''' <summary>
''' Draws an org chart item through the tree chart publisher, in the plan's org chart font, and
''' keeps the picture in an org chart node.
''' </summary>
Public Class PublishOrgChartNodeFactory
  Inherits PublishNodeFactory

  Public PublishTreeChart As IPublishTreeChart
  Public OrgChartSettingsWrapper As OrgChartSettingsWrapper

  Public Sub New(ByVal id As String, ByVal publishTreeChart As IPublishTreeChart, _
      ByVal orgChartSettingsWrapper As OrgChartSettingsWrapper)
    MyBase.New(id)
    Me.PublishTreeChart = publishTreeChart
    Me.OrgChartSettingsWrapper = orgChartSettingsWrapper
  End Sub

  Public Overrides Function CreatePublishNode(ByVal item As Data.IDataItem) As PublishNode
    Dim node As New PublishOrgChartNode(item.ID, _
      CType(item, ITitle).Title, item.GetType.Name)
    If PublishTreeChart IsNot Nothing Then
      If OrgChartSettingsWrapper IsNot Nothing Then PublishTreeChart.Font = OrgChartSettingsWrapper.DefaultFont.Font
      PublishTreeChart.Model = CType(item, TreeChartItem).Model
      node.Image = PublishTreeChart.Create()
    End If
    Return node
  End Function

  Public Overrides Sub ApplySectionProperties(ByVal node As PublishSectionNode)
    ' nothing to apply
  End Sub

End Class
