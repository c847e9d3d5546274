Imports Renvetro.Charts
Imports Renvetro.Charts.Definitions
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Publish
Imports Renvetro.Tables
Imports Renvetro.Tables.Definitions
Imports Renvetro.TreeCharts

''' <summary>
''' Makes the node factories of a document visitor. Each factory is keyed by the type name of the
''' data items it turns into publish nodes.
''' </summary>
Public Class PublishNodeFactoryFactory

  ''' <summary>
  ''' Each Create method builds a new factory on every call, and nothing is cached.
  ''' </summary>
  Public Function CreatePublishTextNodeFactory() As PublishNodeFactory
    ' The first argument is the item type name this factory is keyed by, so it must match the data
    ' item class name exactly.
    Return New PublishTextNodeFactory("TopicItem")
  End Function

  Public Function CreatePublishTableNodeFactory(ByVal spreadsheetModel As ISpreadsheetModel, _
      ByVal tableDefinitions As TableDefinitions, ByVal publishTable As IPublishTable) As PublishNodeFactory
    ' The model, definitions and publisher are passed through unchecked; this class does no null
    ' tests of its own.
    Return New PublishTableNodeFactory("TableItem", spreadsheetModel, tableDefinitions, publishTable)
  End Function

  Public Function CreatePublishOrgChartNodeFactory(ByVal publishTreeChart As IPublishTreeChart, _
      ByVal orgChartSettingsWrapper As OrgChartSettingsWrapper) As PublishNodeFactory
    ' Either argument may be Nothing: with no publisher the node gets no image, and with no
    ' settings the publisher keeps its current font.
    Return New PublishOrgChartNodeFactory("OrgChartItem", publishTreeChart, orgChartSettingsWrapper)
  End Function

  Public Function CreatePublishChartNodeFactory(ByVal spreadsheetModel As ISpreadsheetModel, _
      ByVal chartDefinitions As ChartDefinitions, ByVal publishChart As IPublishChart, _
      ByVal chartSettingsWrapper As ChartSettingsWrapper) As PublishNodeFactory
    ' The settings wrapper is passed last, after the publisher.
    Return New PublishChartNodeFactory("ChartItem", spreadsheetModel, chartDefinitions, publishChart, chartSettingsWrapper)
  End Function

  Public Function CreatePublishSectionNodeFactory() As PublishNodeFactory
    ' Section and TOC section factories need only their key, because everything else comes from
    ' the item itself.
    Return New PublishSectionNodeFactory("SectionItem")
  End Function

  Public Function CreatePublishTOCSectionNodeFactory() As PublishNodeFactory
    ' The TOC key differs from "SectionItem", so the two section kinds are handled by separate
    ' factories.
    Return New PublishTOCSectionNodeFactory("TOCSectionItem")
  End Function

End Class
