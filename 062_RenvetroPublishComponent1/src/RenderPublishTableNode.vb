' Renders a table node as a layout table. Column 0 is an indent spacer as wide as the section's
' ContentIndent. Column 1 holds a "Table: " title in row 0 and, in row 1, the RenderTable that
' RenderTableFactory builds from the node and the current section. The result is appended to the
' provider's CurrentSectionRenderArea.
Imports Renvetro.Data
Imports Renvetro.Publish
Imports C1.C1Preview

Public Class RenderPublishTableNode : Inherits RenderPublishNode
    Public Sub New(ByVal publishProvider As C1PublishProvider, ByVal PublishSectionNodeStack As Stack(Of PublishSectionNode))
        MyBase.new(publishProvider, PublishSectionNodeStack)
    End Sub

    Public Overrides Sub Execute(ByVal node As PublishNode)
        If TypeOf node Is PublishTableNode Then

            'get the table and use TableBuilder to create a RenderTable
            Dim pt As PublishTableNode
            Dim rta As RenderArea
            Dim parentTable As New RenderTable
            parentTable.SplitVertBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfLarge
            ' The page-break rule applies to the outer table, which splits vertically only when
            ' larger than a page. The inner table may split wherever needed, and Rows(1).CanSplit
            ' lets the row holding it break across pages.
            parentTable = MyBase.ApplyPageBreakRule(parentTable, node)


            Dim rt As RenderTable
            pt = node
            Dim tableFactory As New RenderTableFactory(pt, MyBase.PublishSectionNodeStack.Peek())

            rt = tableFactory.Convert

            rt.SplitVertBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded

            Dim renderTextTitle As C1.C1Preview.RenderText = GetRenderTextTitle("Table: " & node.Title, "SubHeadings", Nothing)
            parentTable.Cells(0, 1).RenderObject = renderTextTitle
            parentTable.Cols(0).Width = New C1.C1Preview.Unit(MyBase.PublishSectionNodeStack.Peek.Head.PageSetup.Margins.ContentIndent, UnitTypeEnum.Document)

            'setup the area to render the table
            rta = New RenderArea
            rta.Children.Add(rt)

            parentTable.Cells(1, 1).RenderObject = rta
            parentTable.Rows(1).CanSplit = True
            ' finally add the Table to the PublishProvider
            Me.PublishProvider.CurrentSectionRenderArea.Children.Add(parentTable)
        End If
    End Sub
End Class
