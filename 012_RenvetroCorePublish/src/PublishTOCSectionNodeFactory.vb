' Turns a TOC section data item into a PublishTOCSectionNode. Its section properties (table view,
' header, footer, numbering, styles and page setup) are copied straight into the node head during
' creation, which is why ApplySectionProperties does nothing.
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data.Sections
Imports Renvetro.Data.Styles
Imports Renvetro.Publish

Public Class PublishTOCSectionNodeFactory
  Inherits PublishNodeFactory

  Public Sub New(ByVal id As String)
    MyBase.New(id)
  End Sub

  Public Overrides Function CreatePublishNode(ByVal item As Data.IDataItem) As PublishNode
    ' The item must be an ISimpleFact, an ITitle and a TOCSectionItem, or these casts and the
    ' conversion below fail.
    Dim tocNode As New PublishTOCSectionNode(CType(item, Fact.ISimpleFact).ID, _
      CType(item, ITitle).Title, item.GetType.Name)
    Dim ti As TOCSectionItem = item
    tocNode.IncludeSection = ti.IncludeSection

    ' we'll add the section properties here
    With tocNode.Head
      .TableView = ti.TableView
      .Footer = ti.Footer
      .Header = ti.Header
      .Numbering = ti.Numbering
      .Styles = ti.Styles
      .PageSetup = ti.PageSetup
      ' Only the section with ID "Introduction" has its titles turned off.
      If CType(item, Fact.ISimpleFact).ID = "Introduction" Then
        .IncludeTitles = False
      End If

      ' In either branch, the TOCHeadings style ends up carrying the item's HeadingsFont.
      If .Styles.Contains("TOCHeadings") Then
        .Styles("TOCHeadings").Font = ti.HeadingsFont
      Else
        Dim st As New StyleItem("TOCHeadings", ti.HeadingsFont)
        .Styles.Add(st)
      End If
    End With
    Return tocNode
  End Function

  Public Overrides Sub ApplySectionProperties(ByVal node As PublishSectionNode)
    ' this functionality is being performed in CreatePublishNode
  End Sub

End Class
