Imports Renvetro.Data
Imports Renvetro.Data.Sections
Imports Renvetro.Data.Styles
Imports Renvetro.Publish

''' <summary>
''' Builds section nodes: the head (page setup, header, footer, numbering, styles) and the
''' section's publishing switches come from the SectionItem. The headings and table fonts are
''' written into the "Headings", "SubHeadings" and "Table" styles.
''' </summary>
Public Class PublishSectionNodeFactory
  Inherits PublishNodeFactory

  Public Sub New(ByVal id As String)
    MyBase.New(id)
  End Sub

  ''' <summary>
  ''' Copies the SectionItem's switches and head settings onto a new node, then overlays the item's
  ''' fonts onto the head's style collection.
  ''' </summary>
  Public Overrides Function CreatePublishNode(ByVal item As Data.IDataItem) As PublishNode
    ' Implicit narrowing cast, so an item that is not a SectionItem fails here with an invalid
    ' cast.
    Dim si As SectionItem = item
    Dim sectionNode As New PublishSectionNode(item.ID, _
      CType(item, ITitle).Title, item.GetType.Name)
    sectionNode.IncludeSection = si.IncludeSection
    sectionNode.PageBreaking = si.PageBreaking
    ' Each table or chart switch is gated by its master switch: for example, IncludeTables False
    ' with Include2ndYearTables True gives False.
    sectionNode.Include2ndYearTables = si.IncludeTables AndAlso si.Include2ndYearTables
    sectionNode.IncludeActualTables = si.IncludeTables AndAlso si.IncludeActualTables
    sectionNode.IncludeVarianceTables = si.IncludeTables AndAlso si.IncludeVarianceTables
    sectionNode.Include2ndYearCharts = si.IncludeCharts AndAlso si.Include2ndYearCharts
    sectionNode.IncludeActualCharts = si.IncludeCharts AndAlso si.IncludeActualCharts
    sectionNode.IncludeVarianceCharts = si.IncludeCharts AndAlso si.IncludeVarianceCharts

    With sectionNode.Head
      .TableView = si.TableView
      .Footer = si.Footer
      .Header = si.Header
      .Numbering = si.Numbering
      .PageSetup = si.PageSetup
      ' Without item styles, the head keeps its existing collection, and the font edits below go
      ' into that one.
      If si.Styles IsNot Nothing Then .Styles = si.Styles
      SetStyleFont(.Styles, "Headings", si.HeadingsFont)
      SetStyleFont(.Styles, "SubHeadings", si.SubHeadingsFont)
      If si.TableDefaultFont IsNot Nothing Then
        ' CreateTableStyle may return Nothing; an existing "Table" style is then left untouched.
        Dim tableStyle As StyleItem = StyleCollection.CreateTableStyle(si.TableDefaultFont.Font, si.TableDefaultStyle)
        If tableStyle IsNot Nothing Then
          tableStyle.ID = "Table"
          ' Removing first keeps exactly one "Table" entry, so the new style replaces the old one
          ' instead of duplicating its id.
          If .Styles.Contains("Table") Then .Styles.Remove("Table")
          .Styles.Add(tableStyle)
        End If
      End If
    End With
    Return sectionNode
  End Function

  ''' <summary>
  ''' Changes only the font of an existing style and keeps its other settings; a missing id gets a
  ''' new style that holds just this font.
  ''' </summary>
  Private Sub SetStyleFont(ByVal styles As StyleCollection, ByVal id As String, ByVal font As StyleFont)
    If font Is Nothing Then Return
    If styles.Contains(id) Then
      styles(id).Font = font
    Else
      styles.Add(New StyleItem(id, font))
    End If
  End Sub

  Public Overrides Sub ApplySectionProperties(ByVal node As PublishSectionNode)
    ' the section's own properties are set in CreatePublishNode
  End Sub

End Class
