Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Renvetro.TreeCharts
Imports Renvetro.TreeCharts.Windows.Forms
Imports Xunit

''' <summary>
''' Tests the tree chart model and its editor. Nodes are linked with AppendChild and InsertBefore,
''' and the editor's commands move, indent, outdent and delete the selected node. The chart is then
''' painted into a PNG. Shape turns a node collection into text such as "CEO(Sales(Ops),Finance)",
''' so each step is checked as one string. Commands act on whatever the wrapped tree view has
''' selected, so each step selects its node first.
''' </summary>
Public Class TreeChartTests

    Private Shared Function Node(ByVal title As String, ByVal subtitle As String) As TreeChartNode
        Dim n As New TreeChartNode
        n.Title = title
        n.Subtitle = subtitle
        Return n
    End Function

    ''' <summary>The tree as text, e.g. "CEO(Sales(Ops),Finance)".</summary>
    Private Shared Function Shape(ByVal nodes As TreeChartNodeCollection) As String
        ' Recurses into each node's children; a node without children gets no parentheses, and an
        ' empty collection gives an empty string.
        Return String.Join(",", nodes.Cast(Of TreeChartNode).Select(Function(n) n.Title & If(n.Nodes.Count > 0, "(" & Shape(n.Nodes) & ")", "")))
    End Function

    ''' <summary>An org chart edited through the editor's commands and painted to an image.</summary>
    <Fact>
    Public Sub OrgChartIsEditedInTheEditorAndPaintedToAnImage()
        Dim model As New TreeChartModel
        Dim ceo = Node("CEO", "Jane Roe"), sales = Node("Sales", "Sam Poe"), ops = Node("Ops", "Olga Kay"), finance = Node("Finance", "Frank Li")
        model.Nodes.Add(ceo)
        ceo.AppendChild(sales, False)
        ceo.AppendChild(finance, False)
        ' InsertBefore puts ops ahead of finance under the same parent, so ops falls between sales
        ' and finance.
        finance.InsertBefore(ops, False)
        Assert.Equal("CEO(Sales,Ops,Finance)", Shape(model.Nodes))

        Using form As New Form, editor As New TreeChartEditor
            form.Size = New Size(1000, 500)
            editor.Dock = DockStyle.Fill
            form.Controls.Add(editor)
            form.Show()
            editor.Model = model
            Dim run = Sub(n As TreeChartNode, id As String)
                          editor.Treeview.SelectedItem = n
                          ' The command's ID is the assertion message, so a disabled command is
                          ' named in the failure.
                          Assert.True(editor.Commands(id).Enabled(), id)
                          editor.Commands(id).Execute()
                      End Sub

            ' Demote makes ops the last child of its previous sibling, sales.
            run(ops, "demote")
            Assert.Equal("CEO(Sales(Ops),Finance)", Shape(model.Nodes))
            ' moveUp swaps finance with sales, and sales keeps ops with it.
            run(finance, "moveUp")
            Assert.Equal("CEO(Finance,Sales(Ops))", Shape(model.Nodes))
            run(finance, "moveDown")
            ' moveDown undoes moveUp, and promote puts ops back after its old parent, sales.
            run(ops, "promote")
            Assert.Equal("CEO(Sales,Ops,Finance)", Shape(model.Nodes))
            run(finance, "delete")
            Assert.Equal("CEO(Sales,Ops)", Shape(model.Nodes))
            ' The previous sibling is selected; the top can be neither deleted nor promoted.
            Assert.Same(ops, editor.SelectedItem)
            ' The tree view's node text joins title and subtitle with a slash.
            Assert.Equal("Ops/Olga Kay", CStr(editor.Treeview.Treeview.SelectedNode.Text))
            editor.Treeview.SelectedItem = ceo
            Assert.False(editor.Commands("delete").Enabled())
            Assert.False(editor.Commands("promote").Enabled())
            ' The edits above have marked the editor as dirty.
            Assert.True(editor.IsDirty)

            ' Wide enough for the two levels side by side: a landscape image of boxes.
            Dim blob = CType(editor.DisplayTreeChart, IPublishTreeChart).Create(Imaging.ImageFormat.Png)
            Assert.Equal("png", blob.Extension)
            Using bmp As New Bitmap(New MemoryStream(blob.Data))
                Assert.True(bmp.Width > bmp.Height, bmp.Size.ToString())
                ' The bottom-right pixel is the white background.
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(bmp.Width - 1, bmp.Height - 1).ToArgb())
                ' At least one pixel on row 20 is black.
                Assert.Contains(Enumerable.Range(0, bmp.Width), Function(x) bmp.GetPixel(x, 20).ToArgb() = Color.Black.ToArgb())
            End Using
        End Using
    End Sub

    ' Renaming with no entry selected leaves the chart as it is.
    <Fact>
    Public Sub RenameWithNoEntrySelectedDoesNothing()
        Dim model As New TreeChartModel
        model.Nodes.Add(Node("CEO", "Jane Roe"))
        Using tree As New WrappedTreeview
            tree.Model = model
            ' Clearing the tree view's selection leaves the rename command with no node to act on.
            tree.Treeview.SelectedNode = Nothing
            ' Call New … .Execute() runs the command without keeping it in a variable.
            Call New TreeviewCommand("rename", model, tree).Execute()
            Assert.Equal("CEO", model.Nodes(0).Title)
        End Using
    End Sub

    ' A node's own children are removed from it; its siblings stay with the parent.
    <Fact>
    Public Sub RemovingChildrenTakesOnlyTheNodesOwnChildren()
        Dim model As New TreeChartModel
        Dim ceo = Node("CEO", ""), sales = Node("Sales", ""), ops = Node("Ops", ""), web = Node("Web", "")
        model.Nodes.Add(ceo)
        ceo.AppendChild(sales, False)
        ceo.AppendChild(Node("Finance", ""), False)
        sales.AppendChild(ops, False)
        sales.AppendChild(web, False)

        ' RemoveChild takes only ops; web stays under sales.
        sales.RemoveChild(ops)
        Assert.Equal("CEO(Sales(Web),Finance)", Shape(model.Nodes))
        ' RemoveAllChildren empties only sales; finance, a sibling of sales, stays under ceo.
        sales.RemoveAllChildren()
        Assert.Equal("CEO(Sales,Finance)", Shape(model.Nodes))
    End Sub

End Class
