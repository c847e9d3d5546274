' Assembles a PublishDocumentVisitor from the spreadsheet, table, chart and org-chart publishers
' passed to the constructor. The constructor keeps those collaborators in public fields and builds
' settings wrappers from the content model's setting groups. CreatePublishDocumentVisitor then
' passes the matching collaborators and wrappers into each node factory it registers, stamps the
' product code and version on the visitor's document, and overlays the topic styles. The fields
' can be reassigned between construction and CreatePublishDocumentVisitor, because the visitor
' reads them only during that call.
Imports Renvetro.Charts.Definitions
Imports Renvetro.Charts
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data.Sections
Imports Renvetro.Data.Styles
Imports Renvetro.Fact
Imports Renvetro.Publish
Imports Renvetro.Tables
Imports Renvetro.Tables.Definitions
Imports Renvetro.TreeCharts

Public Class PublishDocumentVisitorFactory


  ' document visitor
  Public SpreadsheetModel As ISpreadsheetModel
  Public TableDefinitions As TableDefinitions
  Public PublishTable As IPublishTable

  Public Chartdefinitions As ChartDefinitions
  Public PublishChart As IPublishChart
  Public PublishTreeChart As IPublishTreeChart 'Orgcharts

  ''' <summary>
  ''' CreatePublishDocumentVisitor copies these defaults into the document's product code and
  ''' version.
  ''' </summary>
  Public ProductCode As String = "BPP"
  Public ProductVersion As String = "11.0"

  Public ChartSettingsWrapper As ChartSettingsWrapper
  Public OrgchartSettingsWrapper As OrgChartSettingsWrapper
  Public TopicSettingsWrapper As TopicSettingsWrapper

  Public Sub New(ByVal spreadsheetModel As ISpreadsheetModel, _
                 ByVal tableDefinitions As TableDefinitions, _
                 ByVal publishTable As IPublishTable, _
                 ByVal chartdefinitions As ChartDefinitions, _
                 ByVal publishChart As IPublishChart, _
                 ByVal publishTreeChart As IPublishTreeChart, _
                 ByVal contentModel As ContentModel)

    Me.SpreadsheetModel = spreadsheetModel
    Me.TableDefinitions = tableDefinitions
    Me.PublishTable = publishTable
    Me.Chartdefinitions = chartdefinitions
    Me.PublishChart = publishChart
    Me.PublishTreeChart = publishTreeChart
    ' Each wrapper is built only when its setting group exists, so a missing group leaves the
    ' field Nothing and the factory that uses it receives Nothing; contentModel itself is
    ' dereferenced directly and must not be Nothing.
    If contentModel.Data.SettingGroups.Contains("ChartSettings") Then
      ChartSettingsWrapper = New Fenbetix.ChartSettingsWrapper( _
       contentModel.Data.SettingGroups("ChartSettings"))
    End If

    If contentModel.Data.SettingGroups.Contains("OrgChartSettings") Then
      OrgchartSettingsWrapper = New Fenbetix.OrgChartSettingsWrapper( _
       contentModel.Data.SettingGroups("OrgChartSettings"))
    End If

    If contentModel.Data.SettingGroups.Contains("TopicSettings") Then
      TopicSettingsWrapper = New Fenbetix.TopicSettingsWrapper( _
       contentModel.Data.SettingGroups("TopicSettings"))
    End If

    ' The workbook currency symbol reaches the chart publisher only when every object in this
    ' chain is present; otherwise the publisher keeps its own symbol.
    If spreadsheetModel IsNot Nothing AndAlso _
       spreadsheetModel.CurrentWorkbook IsNot Nothing AndAlso _
       spreadsheetModel.CurrentWorkbook.CurrencySymbol IsNot Nothing AndAlso _
       publishChart IsNot Nothing Then
      publishChart.CurrencySymbol = spreadsheetModel.CurrentWorkbook.CurrencySymbol
    End If
  End Sub

  Public Function CreatePublishDocumentVisitor() As PublishDocumentVisitor
    Dim pubNodeFactory As New PublishNodeFactoryFactory
    Dim visitor As New PublishDocumentVisitor
    ' Six factories are registered in this order: text, table, org chart, chart, section and TOC
    ' section.
    With visitor.PublishNodeFactories
      .Add(pubNodeFactory.CreatePublishTextNodeFactory)
      .Add(pubNodeFactory.CreatePublishTableNodeFactory( _
        SpreadsheetModel, TableDefinitions, PublishTable))
      .Add(pubNodeFactory.CreatePublishOrgChartNodeFactory( _
        PublishTreeChart, OrgchartSettingsWrapper))
      .Add(pubNodeFactory.CreatePublishChartNodeFactory( _
        SpreadsheetModel, Chartdefinitions, PublishChart, ChartSettingsWrapper))
      .Add(pubNodeFactory.CreatePublishSectionNodeFactory)
      .Add(pubNodeFactory.CreatePublishTOCSectionNodeFactory)
    End With
    visitor.Document.Product.Code = ProductCode
    visitor.Document.Product.Version = ProductVersion
    ApplyTopicStyles(visitor.Document)
    Return visitor
  End Function

  Private Sub ApplyTopicStyles(ByVal doc As PublishDocument)
    ' Without a TopicSettings group, no styles are merged and the document's default font is left
    ' unchanged.
    If TopicSettingsWrapper Is Nothing Then Exit Sub
    Dim styles As StyleCollection = TopicSettingsWrapper.DocumentStyles

    For Each s As StyleItem In styles
      ' An existing style with the same ID is removed first, so the topic version replaces it and
      ' topic settings win over styles already in the document head.
      If doc.Head.Styles.Contains(s.ID) Then doc.Head.Styles.Remove(s.ID)
      doc.Head.Styles.Add(s)
    Next
    doc.SetDefaultFont((TopicSettingsWrapper.DefaultFont.Font))
  End Sub

End Class
