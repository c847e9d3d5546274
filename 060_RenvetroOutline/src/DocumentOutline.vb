' Shows a document's outline as an editable tree and maps menu, toolbar, command and drag-drop
' actions onto the outline's relation nodes. Setting Document runs Init, which loads the insert
' menus and calls DrawOutline; DrawOutline builds the tree through an outline factory. Each edit
' changes a RelationNode rather than a TreeNode, and is wrapped in RememberPositionByRelation and
' RestorePositionByRelation. Each action has a Can... check and a method, and each has an overload
' without a node that acts on TreeView.SelectedNode. The Can... checks drive the enabled state of
' the menu items, the toolbar buttons and the registered commands.
Imports System.ComponentModel
Imports Renvetro.Document
Imports Renvetro.Views
Imports Renvetro.Data

Public Class DocumentOutline
    Inherits Renvetro.Outline.OutlineBase
    Implements IDocumentConsumer

    ''' <summary>
    ''' Set only through the Document property. Init reads it straight away, so it must not be
    ''' Nothing when assigned.
    ''' </summary>
    Private _Document As Document.IDocument
    ''' <summary>
    ''' Declared WithEvents, so the BeginUpdate and EndUpdate handlers attach when DrawOutline
    ''' assigns it and detach when Cleanup sets it to Nothing.
    ''' </summary>
    Private WithEvents OutlineNodes As IOutlineNodeCollection
    ''' <summary>
    ''' Holds the selection as it was when a drag entered the tree, so TreeView_DragLeave can
    ''' restore it after DragOver has moved the selection while hovering.
    ''' </summary>
    Private SelectedNode As System.Windows.Forms.TreeNode

    ''' <summary>
    ''' Rebuilt by each DrawOutline call and released by Cleanup. A non-Nothing value marks that an
    ''' outline is currently drawn.
    ''' </summary>
    Private myOutlinefactory As OutlineFactoryTreeview2(Of TypeAwareOutlineNode)

    Public Sub New()
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Commands = LoadCommands()
        ' The same strip serves every node, and MyContextMenuStrip_Opening recomputes its enabled
        ' items each time it opens.
        TreeView.ContextMenuStrip = MyContextMenuStrip
        ToolStrip.SendToBack()
    End Sub

    ''' <summary>
    ''' Each command name is paired with a Can... predicate and an action from this class. Print and
    ''' printPreview share CanPrint. Insert uses the parameter handlers, because its argument
    ''' arrives as an Object that CanInsert(Object) and InsertItem(Object) cast to a DataType.
    ''' </summary>
    Private Function LoadCommands() As CommandCollection
        Dim results As New Views.CommandCollection
        Dim cd As CommandDelegator = New CommandDelegator("insert")
        cd.EnabledParamHandler = New EnabledParamDelegate(AddressOf CanInsert)
        cd.ExecuteParamHandler = New ExecuteParamDelegate(AddressOf InsertItem)
        results.Add(cd)
        results.Add(New CommandDelegator("rename", AddressOf CanRename, AddressOf Rename))
        results.Add(New CommandDelegator("delete", AddressOf CanDelete, AddressOf DeleteAfterPrompt))
        results.Add(New CommandDelegator("promote", AddressOf CanPromote, AddressOf Promote))
        results.Add(New CommandDelegator("demote", AddressOf CanDemote, AddressOf Demote))
        results.Add(New CommandDelegator("moveUp", AddressOf CanMoveUp, AddressOf MoveUp))
        results.Add(New CommandDelegator("moveDown", AddressOf CanMoveDown, AddressOf MoveDown))
        results.Add(New CommandDelegator("print", AddressOf CanPrint, AddressOf DoPrint))
        results.Add(New CommandDelegator("printPreview", AddressOf CanPrint, AddressOf DoPrintPreview))
        Return results
    End Function

    ''' <summary>
    ''' Enabled states are computed when the menu opens rather than cached, so they always reflect
    ''' the node selected at that moment.
    ''' </summary>
    Private Sub MyContextMenuStrip_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyContextMenuStrip.Opening
        InsertToolStripMenuItem.Enabled = CanInsert()
        DeleteToolStripMenuItem.Enabled = CanDelete()
        PrintToolStripMenuItem.Enabled = CanPrint()
        ' Preview has no predicate of its own and simply follows Print.
        PrintPreviewToolStripMenuItem.Enabled = PrintToolStripMenuItem.Enabled
        RenameToolStripMenuItem.Enabled = CanRename()
        MoveDownToolStripMenuItem.Enabled = CanMoveDown()
        MoveUpToolStripMenuItem.Enabled = CanMoveUp()
        PromoteToolStripMenuItem.Enabled = CanPromote()
        DemoteToolStripMenuItem.Enabled = CanDemote()
        PropertiesToolStripMenuItem.Enabled = CanDoProperties()
        NotesToolStripMenuItem.Enabled = CanDoNotes()
    End Sub

    ''' <summary>
    ''' Called on every SelectionChanged. It covers only the buttons on the toolbar; the move,
    ''' promote and demote states are set only when the context menu opens.
    ''' </summary>
    Private Sub UpdateToolbar()
        InsertToolStripDropDownButton.Enabled = CanInsert()
        RemoveToolStripButton.Enabled = CanDelete()
        RenameToolStripButton.Enabled = CanRename()
        PrintToolStripButton.Enabled = CanPrint()
        PreviewToolStripButton.Enabled = CanPrint()
        PropertiesToolStripButton.Enabled = CanDoProperties()
        NotesToolStripButton.Enabled = CanDoNotes()
    End Sub

    Public Function HasChild() As Boolean
        Return HasChild(TreeView.SelectedNode)
    End Function

    ''' <summary>
    ''' When Node is Nothing the function ends without a Return, so Visual Basic gives False.
    ''' </summary>
    Public Function HasChild(ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        If Not Node Is Nothing Then
            Return Node.Nodes.Count > 0
        End If
    End Function

    Public Function CanContainChildren() As Boolean
        Return CanContainChildren(TreeView.SelectedNode)
    End Function

    ''' <summary>
    ''' The answer comes from the node's data type, looked up by its DataGroup ID. A Nothing node,
    ''' or one that is not an IOutlineNode, falls through and yields False.
    ''' </summary>
    Public Function CanContainChildren(ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        If Not Node Is Nothing Then
            If TypeOf Node Is Renvetro.Data.IOutlineNode Then
                Dim outlineNode As Renvetro.Data.IOutlineNode = Node
                Return DataItemInfo.DataTypes(outlineNode.DataGroup.ID).CanContainChildren
            End If
        End If
    End Function

    Public Function CanRename() As Boolean
        Return CanRename(TreeView.SelectedNode)
    End Function

    ''' <summary>
    ''' Any selected node can be renamed. Rename starts the TreeView's in-place label edit.
    ''' </summary>
    Public Function CanRename(ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        Return Not Node Is Nothing
    End Function

    Public Sub Rename()
        Rename(TreeView.SelectedNode)
    End Sub

    Public Sub Rename(ByVal Node As System.Windows.Forms.TreeNode)
        Node.BeginEdit()
    End Sub

    Private Sub RenameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameToolStripMenuItem.Click, RenameToolStripButton.Click
        Rename()
    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click, PrintToolStripButton.Click
        DoPrint()
    End Sub

    Private Sub PrintPreviewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPreviewToolStripMenuItem.Click, PreviewToolStripButton.Click
        DoPrintPreview()
    End Sub

    Public Sub DoPrint()
        DoPrint(TreeView.SelectedNode)
    End Sub

    Public Sub DoPrint(ByVal Node As System.Windows.Forms.TreeNode)
        OnDoPrint(New ItemActionEventArgs(Node))
    End Sub

    Public Sub DoPrintPreview()
        DoPrintPreview(TreeView.SelectedNode)
    End Sub

    Public Sub DoPrintPreview(ByVal Node As System.Windows.Forms.TreeNode)
        OnDoPrintPreview(New ItemActionEventArgs(Node))
    End Sub

    Public Function CanPrint(ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        Return Not Node Is Nothing
    End Function

    Public Function CanPrint() As Boolean
        Return CanPrint(TreeView.SelectedNode)
    End Function

    ''' <summary>
    ''' Nothing happens during a label edit. The method reads TreeView.SelectedNode.Nodes without a
    ''' null check, so it relies on a node being selected, as CanDelete requires for the command and
    ''' menu paths.
    ''' </summary>
    Public Sub DeleteAfterPrompt()
        If Not InLabelEdit Then
            If TreeView.SelectedNode.Nodes.Count = 0 Then
                ' The default button is Button2, so pressing Enter answers No. The second prompt
                ' differs only in warning that the sub-items go too.
                If MessageBox.Show("Are you sure you want to remove this item from your outline?", "Delete From Outline", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Delete()
                End If
            Else
                If MessageBox.Show("Are you sure you want to remove this item from your outline? This item and the sub-items below it will be removed.", "Delete From Outline", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Delete()
                End If
            End If
        End If
    End Sub

    Public Sub Delete()
        Delete(TreeView.SelectedNode)
    End Sub

    ''' <summary>
    ''' The relation node is removed rather than the TreeNode, so the tree changes when the outline
    ''' collection updates. The position is recorded against the node GetAnotherNode returns,
    ''' because the deleted node itself will no longer exist to restore to.
    ''' </summary>
    Public Sub Delete(ByVal Node As System.Windows.Forms.TreeNode)
        If Not Node Is Nothing Then
            RememberPositionByRelation(GetAnotherNode(Node))
            With CType(Node, Renvetro.Data.IOutlineNode)
                .RelationNode.Remove()
            End With
            RestorePositionByRelation()
        End If
    End Sub

    Public Function CanDelete() As Boolean
        Return CanDelete(TreeView.SelectedNode)
    End Function

    ''' <summary>
    ''' Refused only when both the type forbids deletion and the item was not user-added. For
    ''' example, a non-deletable type whose PlanItem has IsUserAdded = True can still be deleted,
    ''' since InsertItem sets that flag on everything it creates.
    ''' </summary>
    Public Function CanDelete(ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        If Not Node Is Nothing Then
            Dim n As Renvetro.Data.IOutlineNode = Node
            If Not DataItemInfo.DataTypes(n.DataGroup.ID).CanDelete AndAlso Not CType(n.GetDataItem, Renvetro.Data.PlanItem).IsUserAdded Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click, RemoveToolStripButton.Click
        DeleteAfterPrompt()
    End Sub

    ''' <summary>
    ''' Both the menu and the toolbar drop-down get one item per insertable data type. Each item's
    ''' Name is the type Id, which InsertItem_Click and the DropDownOpening handler use to find the
    ''' type again.
    ''' </summary>
    Private Sub LoadInsertMenu()
        If Not DataItemInfo Is Nothing Then
            With InsertToolStripMenuItem.DropDownItems
                .Clear()
                Dim item As System.Windows.Forms.ToolStripItem
                For Each t As Document.DataType In DataItemInfo.DataTypes
                    If t.CanBeInserted Then
                        item = .Add(t.Name & "...", t.SmallImage, AddressOf InsertItem_Click)
                        item.Name = t.Id
                        item = Nothing
                    End If
                Next
            End With
            With InsertToolStripDropDownButton.DropDownItems
                .Clear()
                For Each t As Document.DataType In DataItemInfo.DataTypes
                    If t.CanBeInserted Then
                        Dim item As System.Windows.Forms.ToolStripItem = .Add(t.Name & "...", t.SmallImage, AddressOf InsertItem_Click)
                        item.Name = t.Id
                        item = Nothing
                    End If
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Converts the clicked item back to its DataType through the Name assigned in LoadInsertMenu.
    ''' </summary>
    Private Sub InsertItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tsmi As ToolStripMenuItem = sender
        InsertItem(DataItemInfo.DataTypes(tsmi.Name))
        tsmi = Nothing
    End Sub

    ''' <summary>
    ''' Every insert entry shares one state: all are enabled when the selected node's type can
    ''' contain children, and all are disabled otherwise. Entries are found by type Id with
    ''' ContainsKey, so a type without an entry is skipped.
    ''' </summary>
    Private Sub InsertToolStripMenuItem_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertToolStripMenuItem.DropDownOpening, InsertToolStripDropDownButton.DropDownOpening
        Dim insertEnabled As Boolean = CanInsert()
        With InsertToolStripMenuItem.DropDownItems
            For Each t As Document.DataType In DataItemInfo.DataTypes
                If .ContainsKey(t.Id) Then
                    .Item(t.Id).Enabled = insertEnabled
                End If
            Next
        End With
    End Sub

    Public Function CanInsert(ByVal args As Object) As Boolean
        Return CanInsert(CType(args, Document.DataType))
    End Function

    Public Sub InsertItem(ByVal args As Object)
        InsertItem(CType(args, Document.DataType))
    End Sub

    Public Sub InsertItem(ByVal DataType As Document.DataType)
        InsertItem(DataType, TreeView.SelectedNode)
    End Sub

    ''' <summary>
    ''' The dialog offers either a new item or an existing one of this type. Existing items are
    ''' listed by node ID and clean title. Dictionary.Add throws if two outline nodes share an ID.
    ''' </summary>
    Public Sub InsertItem(ByVal DataType As Document.DataType, ByVal IntoNode As System.Windows.Forms.TreeNode)
        'Determine if we will want to create a new dataitem, or add an exising dataitem to this outline
        Dim f As New FormInsert
        f.Image = DataType.LargeImage
        f.Title = "New " & DataType.Name
        f.CanSelectNew = DataType.CanBeCreated
        Dim existingItems As New Dictionary(Of String, String)
        Dim nodeFilter As New Data.FilterOutlineNodes(DataType.GetOutlineNodes(_Document.ContentModel))
        For Each node As Data.IOutlineNode In nodeFilter.OutlineNodes
            existingItems.Add(node.ID, node.CleanTitle)
        Next
        ' The filtered node collection is disposed as soon as its titles have been copied out.
        nodeFilter.OutlineNodes.Dispose()
        f.ExistingItems = existingItems
        ' Creating a new item is preselected when the type allows it; otherwise the dialog starts
        ' on choosing an existing item.
        If f.CanSelectNew Then
            f.InsertType = FormInsert.InsertTypeEnum.New
        Else
            f.InsertType = FormInsert.InsertTypeEnum.Existing
        End If
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim rn As Data.RelationNode = Nothing
            Select Case f.InsertType
                Case FormInsert.InsertTypeEnum.New
                    Dim ntitle As String = f.Title
                    ' A GUID in "N" format gives 32 hex digits with no dashes, uppercased here,
                    ' and it becomes the new item's ID.
                    Dim nid As String = System.Guid.NewGuid.ToString("N").ToUpper
                    Dim ni As Data.PlanItem = _Document.ContentModel.Data.DataGroups(DataType.Id).Add(nid)
                    ' IsUserAdded marks the item so CanDelete allows removing it later, whatever
                    ' its type's CanDelete says.
                    ni.IsUserAdded = True
                    ni.Title = ntitle
                    ni.Save()
                    rn = New Data.RelationNode(nid, DataType.Id)
                Case FormInsert.InsertTypeEnum.Existing
                    rn = New Data.RelationNode(f.GetSelectedKey, DataType.Id)
            End Select
            ' The new relation is remembered before it is appended, so the selection can move to
            ' the inserted node once the tree rebuilds.
            RememberPositionByRelation(rn)
            ' Appended as the last child of IntoNode. Insert passes False as the second argument,
            ' while the move operations pass True.
            CType(IntoNode, Data.IOutlineNode).RelationNode.AppendChild(rn, False)
            RestorePositionByRelation()
        End If
    End Sub


    Public Function CanInsert() As Boolean
        Return CanInsert(TreeView.SelectedNode)
    End Function

    ''' <summary>
    ''' Used for the general Insert state. It checks only whether the selected node's type can hold
    ''' children.
    ''' </summary>
    Public Function CanInsert(ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        If Not Node Is Nothing Then
            Dim outlineNode As Data.IOutlineNode = Node
            Return DataItemInfo.DataTypes(outlineNode.DataGroup.ID).CanContainChildren
        Else
            Return False
        End If
    End Function


    Public Function CanInsert(ByVal DataType As Document.DataType) As Boolean
        Return CanInsert(DataType, TreeView.SelectedNode)
    End Function

    ''' <summary>
    ''' Also requires the type to be creatable or insertable. For example, a type with both flags
    ''' False is refused even under a container node.
    ''' </summary>
    Public Function CanInsert(ByVal DataType As Document.DataType, ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        If Not Node Is Nothing Then
            Dim outlineNode As Data.IOutlineNode = Node
            If DataItemInfo.DataTypes(outlineNode.DataGroup.ID).CanContainChildren Then
                If Not DataType.CanBeCreated AndAlso Not DataType.CanBeInserted Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Public Function CanMoveUp() As Boolean
        Return CanMoveUp(TreeView.SelectedNode)
    End Function

    Public Function CanMoveUp(ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        If Not CanMove(Node) Then Return False
        If Node.PrevNode Is Nothing Then Return False
        Return True
    End Function

    Public Sub MoveUp()
        MoveUp(TreeView.SelectedNode)
    End Sub

    ''' <summary>
    ''' InsertBefore on the previous sibling places Node ahead of it. With siblings A, B, C and B
    ''' selected, the result is B, A, C.
    ''' </summary>
    Public Sub MoveUp(ByVal Node As System.Windows.Forms.TreeNode)
        Dim n = Node.PrevNode
        If Not n Is Nothing Then
            RememberPositionByRelation()
            CType(n, Data.ISetRelation(Of Data.IOutlineNode)).InsertBefore(CType(Node, Data.IOutlineNode), True)
            RestorePositionByRelation()
        End If
    End Sub

    Private Sub MoveUpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveUpToolStripMenuItem.Click
        MoveUp()
    End Sub

    Public Function CanMoveDown() As Boolean
        Return CanMoveDown(TreeView.SelectedNode)
    End Function

    Public Function CanMoveDown(ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        If Not CanMove(Node) Then Return False
        If Node.NextNode Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Mirrors MoveUp. InsertAfter on the next sibling places Node behind it, so with A, B, C and B
    ''' selected the result is A, C, B.
    ''' </summary>
    Public Sub MoveDown(ByVal Node As System.Windows.Forms.TreeNode)
        Dim n = Node.NextNode
        If Not n Is Nothing Then
            RememberPositionByRelation()
            CType(n, Data.ISetRelation(Of Data.IOutlineNode)).InsertAfter(CType(Node, Data.IOutlineNode), True)
            RestorePositionByRelation()
        End If
    End Sub

    Public Sub MoveDown()
        MoveDown(TreeView.SelectedNode)
    End Sub

    Private Sub MoveDownToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDownToolStripMenuItem.Click
        MoveDown()
    End Sub

    ''' <summary>
    ''' Needs a parent, because promotion places the node after that parent. A top-level node cannot
    ''' be promoted.
    ''' </summary>
    Public Function CanPromote(ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        If Not CanMove(Node) Then Return False
        If Node.Parent Is Nothing Then Return False
        Return True
    End Function

    Public Function CanPromote() As Boolean
        Return CanPromote(TreeView.SelectedNode)
    End Function

    Public Sub Promote()
        Promote(TreeView.SelectedNode)
    End Sub

    ''' <summary>
    ''' InsertAfter on the parent moves Node out one level, directly after its former parent. For
    ''' example, child X of A, where A is followed by B, ends up between A and B.
    ''' </summary>
    Public Sub Promote(ByVal Node As System.Windows.Forms.TreeNode)
        Dim n = Node.Parent
        If Not n Is Nothing Then
            RememberPositionByRelation()
            CType(n, Data.ISetRelation(Of Data.IOutlineNode)).InsertAfter(CType(Node, Data.IOutlineNode), True)
            RestorePositionByRelation()
        End If
    End Sub

    Private Sub PromoteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PromoteToolStripMenuItem.Click
        Promote()
    End Sub

    Public Function CanDemote() As Boolean
        Return CanDemote(TreeView.SelectedNode)
    End Function

    ''' <summary>
    ''' Demotion makes the node a child of its previous sibling, so that sibling must exist and its
    ''' type must be able to contain children.
    ''' </summary>
    Public Function CanDemote(ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        If Not CanMove(Node) Then Return False
        Dim n = Node.PrevNode
        If Not n Is Nothing Then
            Return CanContainChildren(n)
        End If
        Return False
    End Function

    Public Sub Demote()
        Demote(TreeView.SelectedNode)
    End Sub

    ''' <summary>
    ''' AppendChild on the previous sibling makes Node its last child. With A, B and B selected, B
    ''' goes under A after A's existing children.
    ''' </summary>
    Public Sub Demote(ByVal Node As System.Windows.Forms.TreeNode)
        Dim n = Node.PrevNode
        If Not n Is Nothing Then
            RememberPositionByRelation()
            CType(n, Data.ISetRelation(Of Data.IOutlineNode)).AppendChild(CType(Node, Data.IOutlineNode), True)
            RestorePositionByRelation()
        End If
    End Sub

    Private Sub DemoteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DemoteToolStripMenuItem.Click
        Demote()
    End Sub

#Region "Drag Drop"

    ''' <summary>
    ''' A node that fails CanMove is still dragged, but with no allowed effect, so it cannot be
    ''' dropped anywhere.
    ''' </summary>
    Private Sub TreeView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeView.ItemDrag
        If CanMove(e.Item) Then
            DoDragDrop(e.Item, DragDropEffects.Move)
        Else
            DoDragDrop(e.Item, DragDropEffects.None)
        End If
    End Sub

    ''' <summary>
    ''' The drop target is the current selection, which DragOver keeps on the node under the cursor.
    ''' Two payloads are accepted: a RelationNode, or a TypeAwareOutlineNode from a tree, whose
    ''' RelationNode is used. The second argument to AppendChild is True only when the allowed
    ''' effect is exactly Move.
    ''' </summary>
    Private Sub TreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView.DragDrop
        If e.Data.GetDataPresent(GetType(Data.RelationNode)) Then
            Dim rn As Data.RelationNode = e.Data.GetData(GetType(Data.RelationNode))
            Dim target As Data.IOutlineNode = TreeView.SelectedNode
            If Not target Is Nothing Then
                RememberPositionByRelation(rn)
                target.RelationNode.AppendChild(rn, e.AllowedEffect = DragDropEffects.Move)
                RestorePositionByRelation()
            End If
        ElseIf e.Data.GetDataPresent(GetType(TypeAwareOutlineNode)) Then
            Dim n As System.Windows.Forms.TreeNode = e.Data.GetData(GetType(TypeAwareOutlineNode))
            Dim source As Data.IOutlineNode = n
            Dim target As Data.IOutlineNode = TreeView.SelectedNode
            If Not target Is Nothing Then
                RememberPositionByRelation(source.RelationNode)
                target.RelationNode.AppendChild(source.RelationNode, e.AllowedEffect = DragDropEffects.Move)
                RestorePositionByRelation()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the two payload types are accepted. The selection is saved here so that DragLeave can
    ''' put it back.
    ''' </summary>
    Private Sub TreeView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView.DragEnter
        SelectedNode = TreeView.SelectedNode
        If e.Data.GetDataPresent(GetType(TypeAwareOutlineNode)) OrElse e.Data.GetDataPresent(GetType(Data.RelationNode)) Then
            e.Effect = e.AllowedEffect
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Restores the selection saved in DragEnter, which DragOver may have replaced with whichever
    ''' node the cursor crossed.
    ''' </summary>
    Private Sub TreeView_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView.DragLeave
        IgnoreSelection = True
        SelectItem(SelectedNode)
        IgnoreSelection = False
    End Sub

    ''' <summary>
    ''' Selects the node under the cursor so the drop has a target, flagging the change with
    ''' IgnoreSelection. The effect is cleared when CanMoveOnto refuses the target.
    ''' </summary>
    Private Sub TreeView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView.DragOver
        If e.Data.GetDataPresent(GetType(Data.RelationNode)) Then
            Dim targetNode As System.Windows.Forms.TreeNode = TreeView.GetNodeAt(TreeView.PointToClient(New Point(e.X, e.Y)))
            If Not TreeView.SelectedNode Is targetNode Then
                IgnoreSelection = True
                SelectItem(targetNode)
                IgnoreSelection = False
            End If
            Dim sourceNode As Data.RelationNode = e.Data.GetData(GetType(Data.RelationNode))
            If CanMoveOnto(sourceNode, targetNode) Then
                e.Effect = e.AllowedEffect
            Else
                e.Effect = DragDropEffects.None
            End If
        ElseIf e.Data.GetDataPresent(GetType(TypeAwareOutlineNode)) Then
            Dim targetNode As System.Windows.Forms.TreeNode = TreeView.GetNodeAt(TreeView.PointToClient(New Point(e.X, e.Y)))
            If Not TreeView.SelectedNode Is targetNode Then
                IgnoreSelection = True
                SelectItem(targetNode)
                IgnoreSelection = False
            End If
            Dim sourceNode As System.Windows.Forms.TreeNode = e.Data.GetData(GetType(TypeAwareOutlineNode))
            If CanMoveOnto(sourceNode, targetNode) Then
                e.Effect = e.AllowedEffect
            Else
                e.Effect = DragDropEffects.None
            End If

            Dim pt As Point = TreeView.PointToClient(Cursor.Position)
            ' When dragging a tree node, the cursor within 20 pixels of the bottom scrolls the
            ' tree down one step per DragOver. For example, with Height 300, pt.Y 285 gives 305 >
            ' 300. The branch for the top edge scrolls up.
            If pt.Y + 20 > TreeView.Height Then
                'Scroll down
                GUI.NativeMethods.SendMessage(TreeView.Handle, 277UI, 1, 1)
            ElseIf pt.Y < TreeView.Top + 20 Then
                'Scroll up
                GUI.NativeMethods.SendMessage(TreeView.Handle, 277UI, 0, 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refuses a missing target and any target inside the dragged relation's own subtree. Otherwise
    ''' the target's type decides whether it can take children.
    ''' </summary>
    Private Function CanMoveOnto(ByVal RelationNode As Data.RelationNode, ByVal TargetNode As System.Windows.Forms.TreeNode) As Boolean
        If TargetNode Is Nothing Then Return False
        'Test is RelationNode is a predecessor of TargetNode
        If IsDecendant(RelationNode, CType(TargetNode, Data.IOutlineNode).RelationNode) Then Return False
        'Determine if Target node is allowed to have children (based on Node type)
        Return DataItemInfo.DataTypes(CType(TargetNode, Data.IOutlineNode).DataGroup.ID).CanContainChildren
    End Function

    ''' <summary>
    ''' The same rule as the RelationNode overload, but walking TreeNode parents.
    ''' </summary>
    Private Function CanMoveOnto(ByVal SourceNode As System.Windows.Forms.TreeNode, ByVal TargetNode As System.Windows.Forms.TreeNode) As Boolean
        If TargetNode Is Nothing Then Return False
        'Test is SourceNode is a predecessor of TargetNode
        If IsDecendant(SourceNode, TargetNode) Then Return False
        'Determine if Target node is allowed to have children (based on Node type)
        Return DataItemInfo.DataTypes(CType(TargetNode, Data.IOutlineNode).DataGroup.ID).CanContainChildren
    End Function

    ''' <summary>
    ''' Walks up the parent chain from TestNode. For example, dragging A onto A's grandchild G
    ''' visits G, then its parent, then A; it finds A and returns True, so the drop is refused.
    ''' </summary>
    Private Function IsDecendant(ByVal ReferenceNode As Data.RelationNode, ByVal TestNode As Data.RelationNode) As Boolean
        'Search up from TestNode looking for ReferenceNode
        Do While Not TestNode Is Nothing
            If TestNode Is ReferenceNode Then Return True
            TestNode = TestNode.ParentNode
        Loop
        Return False
    End Function

    Private Function IsDecendant(ByVal ReferenceNode As System.Windows.Forms.TreeNode, ByVal TestNode As System.Windows.Forms.TreeNode) As Boolean
        'Search up from TestNode looking for ReferenceNode
        Do While Not TestNode Is Nothing
            If TestNode Is ReferenceNode Then Return True
            TestNode = TestNode.Parent
        Loop
        Return False
    End Function

#End Region

    Private Sub PropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesToolStripMenuItem.Click, PropertiesToolStripButton.Click
        DoProperties()
    End Sub

    Private Sub NotesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotesToolStripMenuItem.Click, NotesToolStripButton.Click
        DoNotes()
    End Sub

    ''' <summary>
    ''' Assigning a document immediately rebuilds the insert menus and redraws its default outline.
    ''' </summary>
    Public Property Document() As Renvetro.Document.IDocument Implements IDocumentConsumer.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As Renvetro.Document.IDocument)
            _Document = value
            Init()
        End Set
    End Property

    ''' <summary>
    ''' Any previous factory and node collection are released first. The selection and tree nodes
    ''' are cleared before the new nodes are built. The factory's event is hooked before
    ''' CreateNodeCollection, so the events raised while building reach NotifyOutlineFactoryEvent.
    ''' </summary>
    Public Sub DrawOutline(ByVal OutlineId As String)
        If Not myOutlinefactory Is Nothing Then
            Cleanup()
        End If
        OutlineNodes = _Document.ContentModel.OutlineGroups(OutlineId)
        OutlineNodes.Refresh()
        myOutlinefactory = New OutlineFactoryTreeview2(Of TypeAwareOutlineNode)(_Document.ContentModel, OutlineNodes, TreeView.Nodes)
        myOutlinefactory.UseOutlineNumbering = True
        SelectItem(Nothing)
        TreeView.Nodes.Clear()
        AddHandler myOutlinefactory.OutlineFactoryEvent, AddressOf NotifyOutlineFactoryEvent
        myOutlinefactory.CreateNodeCollection()
        TreeView.ExpandAll()
        ' After ExpandAll the view is scrolled back to the first root node.
        If TreeView.Nodes.Count > 0 Then TreeView.TopNode = TreeView.Nodes(0)
    End Sub

    ''' <summary>
    ''' The outline node collection's BeginUpdate and EndUpdate suspend and resume tree
    ''' painting. They must stay paired, or the tree stays frozen. While the nodes are rebuilt,
    ''' the selection the tree moves by itself off a removed node navigates nowhere.
    ''' </summary>
    Private Sub BeginUpdate(ByVal sender As Object) Handles OutlineNodes.BeginUpdate
        ' Stops repainting while the collection changes.
        TreeView.BeginUpdate()
        IgnoreSelection = True
    End Sub

    ''' <summary>
    ''' Must follow every BeginUpdate.
    ''' </summary>
    Private Sub EndUpdate(ByVal sender As Object) Handles OutlineNodes.EndUpdate
        TreeView.EndUpdate()
        IgnoreSelection = False
    End Sub

    ''' <summary>
    ''' Unhooks the event before disposing the factory. Setting the WithEvents field to Nothing also
    ''' detaches the BeginUpdate and EndUpdate handlers.
    ''' </summary>
    Private Sub Cleanup()
        RemoveHandler myOutlinefactory.OutlineFactoryEvent, AddressOf NotifyOutlineFactoryEvent
        myOutlinefactory.Dispose()
        myOutlinefactory = Nothing

        If TypeOf OutlineNodes Is IDisposable Then
            CType(OutlineNodes, IDisposable).Dispose()
        End If
        OutlineNodes = Nothing
    End Sub

    ''' <summary>
    ''' DataItemInfo has to be set before LoadInsertMenu, which returns early when it is Nothing.
    ''' </summary>
    Private Sub Init()
        DataItemInfo = _Document.DataItemInfo
        LoadInsertMenu()
        DrawOutline(_Document.OutlineId)
    End Sub

    Private Sub DocumentOutline_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Guarded because Cleanup dereferences the factory, which is Nothing if no outline was
        ' ever drawn.
        If myOutlinefactory IsNot Nothing Then Cleanup()
    End Sub

    ''' <summary>
    ''' Keeps the toolbar's enabled states in step with the selected node.
    ''' </summary>
    Private Sub DocumentOutline_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectionChanged
        UpdateToolbar()
    End Sub

End Class
