' Turns table data items into PublishTableNode objects. Each item's TableDefinition is looked up
' by ID, pushed into the display table and rendered by the publish table. The same publish table
' object serves as both DisplayTable and PublishTable, so each Display call sets up what the
' following Create and GetTableWidthInPoints return. ApplySectionProperties must run for a section
' before its items are created, because it sets the HTML output options and CurrentSectionNode,
' whose head styles CreatePublishNode reads and extends. The alternate-view methods build extra
' 2nd-year, actual and variance tables for the same item when the section asks for them.
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data.Styles
Imports Renvetro.Data.Sections
Imports Renvetro.Fact
Imports Renvetro.Publish
Imports Renvetro.Tables
Imports Renvetro.Tables.Definitions
Imports Renvetro.Views.AlternateViews

Public Class PublishTableNodeFactory
  Inherits PublishNodeFactory
  Implements IPublishNodeAlternateViewFactory

  Private _spreadsheetModel As ISpreadsheetModel
  Public Property SpreadsheetModel() As ISpreadsheetModel
    Get
      Return _spreadsheetModel
    End Get
    Set(ByVal value As ISpreadsheetModel)
      _spreadsheetModel = value
    End Set
  End Property

  Private _tableDefinitions As TableDefinitions
  Public Property TableDefinitions() As TableDefinitions
    Get
      Return _tableDefinitions
    End Get
    Set(ByVal value As TableDefinitions)
      _tableDefinitions = value
    End Set
  End Property

  Private _publishTable As IPublishTable
  Public Property PublishTable() As IPublishTable
    Get
      Return _publishTable
    End Get
    Set(ByVal value As IPublishTable)
      _publishTable = value
    End Set
  End Property

  Private _displayTable As Tables.IDisplayTable
  Public Property DisplayTable() As Tables.IDisplayTable
    Get
      Return _displayTable
    End Get
    Set(ByVal value As Tables.IDisplayTable)
      _displayTable = value
    End Set
  End Property

  Public Sub New(ByVal id As String, _
      ByVal spreadsheetModel As ISpreadsheetModel, _
      ByVal tableDefinitions As TableDefinitions, _
      ByVal publishTable As IPublishTable)

    MyBase.New(id)

    ' An extended publish table receives the spreadsheet model only when it has none yet; a model
    ' it already holds is kept.
    If TypeOf (publishTable) Is IPublishTableExtended Then
      Dim ptExtended As IPublishTableExtended = publishTable
      If ptExtended.SpreadsheetModel Is Nothing Then ptExtended.SpreadsheetModel = spreadsheetModel
    End If
    TableSettingsWrapper = TableSettingsWrapper
    Me.SpreadsheetModel = spreadsheetModel
    Me.TableDefinitions = tableDefinitions
    Me.PublishTable = publishTable
    ' The publish table is stored again as the display table, so Display and Create act on one
    ' object.
    Me.DisplayTable = publishTable
  End Sub

  Public Overrides Function CreatePublishNode(ByVal item As IDataItem) As PublishNode
    ' Any exception, such as an item ID missing from TableDefinitions or an item that is not a
    ' TableItem, makes this return Nothing instead of a node.
    Try
      Dim tableNode As New PublishTableNode(CType(item, Fact.ISimpleFact).ID, _
        CType(item, ITitle).Title, item.GetType.Name)
      Dim td As TableDefinition = TableDefinitions(CType(item, ISimpleFact).ID)

      ' Classic user-defined tables take the item's print area before display, so the rendered
      ' range follows the item.
      If TypeOf (td) Is Tables.Definitions.ClassicUserDefinedTableDefinition Then
        CType(td, Tables.Definitions.ClassicUserDefinedTableDefinition).PrintArea = CType(item, TableItem).PrintArea
      End If

      ' This must come before Create and GetTableWidthInPoints, which render and measure the
      ' definition set here.
      Me.DisplayTable.Display(td)

      tableNode.Text = Me.PublishTable.Create()
      ' widths
      tableNode.Width = Me.PublishTable.GetTableWidthInPoints()

      ' get style from item and apply to node
      Dim st As StyleItem
      With CType(item, TableItem)
        ' The style ID starts as the name of the item's PublishStyle enum value; Enum.GetName
        ' yields Nothing for an undefined value, and the check below then skips styling.
        tableNode.StyleID = [Enum].GetName(.PublishStyle.GetType, .PublishStyle)
        If tableNode.StyleID <> Nothing Then
          ' SectionDefault maps to the section's plain "Table" style.
          If tableNode.StyleID = "SectionDefault" Then
            tableNode.StyleID = "Table"
            ' check if style is already there
          ElseIf Not CurrentSectionNode.Head.Styles.Contains("Table." & tableNode.StyleID) Then
            If CurrentSectionNode.Head.Styles.Contains("Table") Then
              st = Nothing
              st = StyleCollection.CreateTableStyle(CurrentSectionNode.Head.Styles("Table").Font.Font, tableNode.StyleID)
              st.ID = "Table." & tableNode.StyleID
              If st IsNot Nothing Then CurrentSectionNode.Head.Styles.Add(st)
            End If
            tableNode.StyleID = "Table." & tableNode.StyleID
          End If
        End If
      End With

      Return tableNode
    Catch
      Return Nothing
    End Try

  End Function

  ' 2nd year

  Public Function CreatePublishNode2ndYear(ByVal item As IDataItem, ByVal publishSectionNode As PublishSectionNode) As PublishNode Implements IPublishNodeAlternateViewFactory.CreatePublishNode2ndYear

    Dim pn As PublishTableNode = Nothing
    ' A 2nd-year table needs both the section flag and a landscape page orientation; otherwise
    ' Nothing is returned.
    If publishSectionNode.Include2ndYearTables Then
      ' currenly second year tables are only visible on landscape sections
      If publishSectionNode.Head.PageSetup.PageOrientation = Data.Sections.PageSetup.Orientation.Landscape Then
        pn = CreatePublishNodeAlternateView(item, publishSectionNode, "2ndYear")
      End If
    End If
    Return pn

  End Function

  ' Actual

  Public Function CreatePublishNodeActual(ByVal item As IDataItem, ByVal publishSectionNode As PublishSectionNode) As PublishNode Implements IPublishNodeAlternateViewFactory.CreatePublishNodeActual

    Dim pn As PublishTableNode = Nothing
    ' Returns Nothing when the section excludes actual tables or no matching view definition is
    ' found.
    If publishSectionNode.IncludeActualTables Then
      pn = CreatePublishNodeAlternateView(item, publishSectionNode, "Actual")
    End If
    Return pn

  End Function

  ' Variance

  Public Function CreatePublishNodeVariance(ByVal item As IDataItem, ByVal publishSectionNode As PublishSectionNode) As PublishNode Implements IPublishNodeAlternateViewFactory.CreatePublishNodeVariance
    Dim pn As PublishTableNode = Nothing
    If publishSectionNode.IncludeVarianceTables Then
      pn = CreatePublishNodeAlternateView(item, publishSectionNode, "Variance")
    End If
    Return pn
  End Function

  ' Alternate view

  Private Function CreatePublishNodeAlternateView(ByVal item As IDataItem, ByVal publishSectionNode As PublishSectionNode, ByVal alternateViewID As String) As PublishNode

    Dim pn As PublishTableNode = Nothing
    ' Alternate views exist only for classic table definitions, and any other definition type
    ' yields Nothing; unlike CreatePublishNode, an exception from a missing ID propagates here.
    Dim tdBase As TableDefinition = TableDefinitions(CType(item, ISimpleFact).ID)
    If TypeOf (tdBase) Is Tables.Definitions.ClassicTableDefinition Then
      Dim ctd20 As Tables.Definitions.ClassicTableDefinition = CType(tdBase, Tables.Definitions.ClassicTableDefinition)
      Dim td As Tables.Definitions.TableDefinition = Nothing
      ' repeat in variance there could be a number of different tables 
      If ctd20.AlternateViews IsNot Nothing Then
        For Each av As IAlternateView In ctd20.AlternateViews
          ' Views are matched by substring of their ID, and each view that matches and has its own
          ' definition overwrites td, so the last such view in the list is the one rendered.
          If av.ID.Contains(alternateViewID) Then
            If TableDefinitions.Contains(av.ID) Then
              td = TableDefinitions(av.ID)
              ' The "#title#" placeholder in the view's original title is replaced by the item's
              ' title, which requires the item to be a PlanItem.
              td.Title = Replace(td.TitleOriginal, "#title#", CType(item, PlanItem).Title)
            End If
          End If
        Next
      End If

      'end repeat
      If td IsNot Nothing Then
        'newly instantiated node
        pn = New PublishTableNode(CType(item, ISimpleFact).ID, td.Title, item.GetType.Name)
        ' Only the "2ndYear" view marks the node as a 2nd-year table.
        pn.Is2ndYear = (alternateViewID = "2ndYear")

        Me.DisplayTable.Display(td)
        pn.Text = Me.PublishTable.Create()

        ' widths
        pn.Width = Me.PublishTable.GetTableWidthInPoints()
      End If
    End If
    Return pn

  End Function

  Public Overrides Sub ApplySectionProperties(ByVal node As PublishSectionNode)
    ' The section node is stored for the style handling in CreatePublishNode; tables are then
    ' rendered as HTML without formatting, and an extended table follows the section's table view.
    Me.CurrentSectionNode = node
    PublishTable.TableFormat = Tables.TableFormat.HTML
    PublishTable.IncludeFormatting = False
    If TypeOf (Me.PublishTable) Is IPublishTableExtended Then CType(Me.PublishTable, IPublishTableExtended).TableView = node.Head.TableView
  End Sub

  Private _tableSettingsWrapper As TableSettingsWrapper
  Public Property TableSettingsWrapper() As TableSettingsWrapper
    Get
      Return _tableSettingsWrapper
    End Get
    Set(ByVal value As TableSettingsWrapper)
      _tableSettingsWrapper = value
    End Set
  End Property

  Private _currentSectionNode As PublishSectionNode
  Public Property CurrentSectionNode() As PublishSectionNode
    Get
      Return _currentSectionNode
    End Get
    Set(ByVal value As PublishSectionNode)
      _currentSectionNode = value
    End Set
  End Property
End Class
