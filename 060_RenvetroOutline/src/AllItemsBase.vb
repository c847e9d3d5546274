' Provides an abstract tree-outline control for document data items, with a context menu and a
' named command collection for insert, print, print preview, rename and delete. Each action has a
' parameterless form that targets the tree's selected node and an overload that takes a node, and
' the Can* predicates gate both the menu items and the commands. A document is supplied through
' the Document property, which also sets DataItemInfo. Init must run after that: it builds the
' Insert submenu from the subclass's GetDataTypes and then has the subclass draw the tree.
' Subclasses supply the data types, the per-type insert rule and the drawing.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports Renvetro.Views
Imports Renvetro.GUI
Imports Renvetro.Data
Imports Renvetro.Fact
Imports Renvetro.Document

Public MustInherit Class AllItemsBase
    Inherits OutlineBase
    Implements Renvetro.Document.IDocumentConsumer


#Region "CTor"
    ''' <summary>
    ''' The command collection is built here, so it exists before any document is assigned. The
    ''' context menu is attached to the tree so that right-clicking a node shows it.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Commands = LoadCommands()
        Me.TreeView.ContextMenuStrip = MyContextMenuStrip
    End Sub
#End Region

    Private RelationToSelect As RelationNode


#Region "Text"

    Dim _Text As String

    ''' <summary>
    ''' The caption is kept only in the private field and is not passed on to the base control's
    ''' Text.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal Value As String)
            _Text = Value
        End Set
    End Property

#End Region


#Region "Print/Print Preview/Pagination"
    ''' <summary>
    ''' Printing is only requested here: the node is wrapped in ItemActionEventArgs and handed to
    ''' OnDoPrint, and whatever handles that does the work.
    ''' </summary>
    Public Sub DoPrint()
        Me.DoPrint(TreeView.SelectedNode)
    End Sub

    Public Sub DoPrint(ByVal Node As TreeNode)
        Me.OnDoPrint(New ItemActionEventArgs(Node))
    End Sub

    Public Sub DoPrintPreview()
        Me.DoPrintPreview(TreeView.SelectedNode)
    End Sub

    Public Sub DoPrintPreview(ByVal Node As TreeNode)
        Me.OnDoPrintPreview(New ItemActionEventArgs(Node))
    End Sub

    ''' <summary>
    ''' Any non-null node can be printed. The parameterless overload checks the current selection.
    ''' </summary>
    Public Function CanPrint(ByVal Node As TreeNode) As Boolean
        Return Not Node Is Nothing
    End Function

    Public Function CanPrint() As Boolean
        Return Me.CanPrint(TreeView.SelectedNode)
    End Function

    Public Function CanPrintPreview(ByVal Node As TreeNode) As Boolean
        Return Not Node Is Nothing
    End Function

    Public Function CanPrintPreview() As Boolean
        Return Me.CanPrintPreview(TreeView.SelectedNode)
    End Function


    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        Me.DoPrint()
    End Sub

    Private Sub PrintPreviewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPreviewToolStripMenuItem.Click
        Me.DoPrintPreview()
    End Sub

#End Region

#Region "Rename"

    Public Function CanRename() As Boolean
        Return Me.CanRename(TreeView.SelectedNode)
    End Function

    Public Function CanRename(ByVal Node As TreeNode) As Boolean
        Return Not Node Is Nothing
    End Function

    Public Sub Rename()
        Me.Rename(TreeView.SelectedNode)
    End Sub

    ''' <summary>
    ''' This only puts the node into label-edit mode. Nothing is written to the data item in this
    ''' method.
    ''' </summary>
    Public Sub Rename(ByVal Node As TreeNode)
        Node.BeginEdit()
    End Sub

    Private Sub RenameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameToolStripMenuItem.Click
        Me.Rename()
    End Sub
#End Region


#Region "Delete"

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Me.DeleteAfterPrompt()
    End Sub

    ''' <summary>
    ''' The method does nothing while a node label is being edited. The prompt defaults to No
    ''' (Button2), so pressing Enter does not delete anything.
    ''' </summary>
    Public Sub DeleteAfterPrompt()
        Dim oResult As DialogResult
        If Not Me.InLabelEdit Then
            ' Add an "Please Confirm" message before deleting node
            oResult = MessageBox.Show("Are you sure you want to permanently delete this item from your document?", "Delete From Outline", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            If oResult = Windows.Forms.DialogResult.Yes Then
                Me.Delete()
            End If
        End If
    End Sub

    Public Sub Delete()
        Me.Delete(TreeView.SelectedNode)
    End Sub

    ''' <summary>
    ''' The order of steps matters. A neighbouring node is remembered first because the selected
    ''' node vanishes once its data item is removed. Next, every relationship-group entry for the
    ''' item's ID in its data group is removed, then the item itself, and finally the selection is
    ''' restored to the remembered node. A null node does nothing.
    ''' </summary>
    Public Sub Delete(ByVal Node As TreeNode)
        If Not Node Is Nothing Then
            Dim oNode As IOutlineNode = Node
            Me.RememberPositionById(Me.GetAnotherNode(Node))
            Me._Document.ContentModel.Data.RelationshipGroups.RemoveAll(oNode.ID, oNode.DataGroup.ID)
            oNode.GetDataItem().Remove()
            Me.RestorePositionById()
            oNode = Nothing
        End If
    End Sub

    Public Function CanDelete() As Boolean
        Return Me.CanDelete(TreeView.SelectedNode)
    End Function

    ''' <summary>
    ''' Only items flagged IsUserAdded can be deleted, which includes those created by InsertItem. A
    ''' null node gives False.
    ''' </summary>
    Public Function CanDelete(ByVal Node As TreeNode) As Boolean
        Dim bResult As Boolean
        If Not Node Is Nothing Then
            Dim oNode As IOutlineNode = Node
            bResult = CType(oNode.GetDataItem(), PlanItem).IsUserAdded
        End If
        Return bResult
    End Function
#End Region


#Region "Insert"
    ''' <summary>
    ''' The submenu is cleared and rebuilt with one entry for each creatable type, and each entry's
    ''' Name is set to the type Id so it can be looked up by key later. The menu is hidden when
    ''' GetDataTypes returns Nothing or no type can be created. For example, three types with one
    ''' creatable give one entry and a visible menu. Without DataItemInfo the method does nothing,
    ''' so a document must be set before Init.
    ''' </summary>
    Private Sub LoadInsertMenu()
        Dim t As DataType
        Dim oTypes As IList(Of DataType)
        Dim iCount As Integer
        Dim oItems As ToolStripItemCollection

        If Not Me.DataItemInfo Is Nothing Then
            oItems = Me.InsertToolStripMenuItem.DropDownItems
            oItems.Clear()
            oTypes = Me.GetDataTypes()

            If oTypes Is Nothing Then
                Me.InsertToolStripMenuItem.Visible = False
            Else
                ' Add menu items
                iCount = 0
                For Each t In oTypes
                    If t.CanBeCreated Then
                        With oItems.Add(t.Name, t.SmallImage, New System.EventHandler(AddressOf InsertItem_Click))
                            .Name = t.Id
                            iCount = iCount + 1
                        End With
                    End If
                Next
                Me.InsertToolStripMenuItem.Visible = iCount > 0
            End If

            oItems = Nothing
        End If
    End Sub

    ''' <summary>
    ''' These Object overloads adapt the "insert" command's parameter to a DataType. A value of any
    ''' other type makes the cast throw.
    ''' </summary>
    Public Function CanInsert(ByVal args As Object) As Boolean
        Return Me.CanInsert(CType(args, Document.DataType))
    End Function

    Public Sub InsertItem(ByVal args As Object)
        Me.InsertItem(CType(args, Document.DataType))
    End Sub

    ''' <summary>
    ''' The sender's Name holds the type Id that LoadInsertMenu assigned, and it is used as the key
    ''' into DataItemInfo.DataTypes.
    ''' </summary>
    Private Sub InsertItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim oItem As ToolStripMenuItem
        oItem = CType(sender, ToolStripMenuItem)
        Me.InsertItem(Me.DataItemInfo.DataTypes(oItem.Name))
        oItem = Nothing
    End Sub

    ''' <summary>
    ''' Each time the submenu opens, every existing entry is re-enabled or disabled against the
    ''' current selection. Types that have no entry are skipped.
    ''' </summary>
    Private Sub InsertToolStripMenuItem_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertToolStripMenuItem.DropDownOpening
        Dim oType As Renvetro.Document.DataType
        Dim oItems As ToolStripItemCollection
        oItems = Me.InsertToolStripMenuItem.DropDownItems
        For Each oType In Me.DataItemInfo.DataTypes
            If oItems.ContainsKey(oType.Id) Then
                oItems.Item(oType.Id).Enabled = Me.CanInsert(oType)
            End If
        Next
        oItems = Nothing
    End Sub

    ''' <summary>
    ''' A new item is added to the data group keyed by the type Id, with a fresh GUID as 32
    ''' uppercase hex digits and no hyphens. It is marked user-added so CanDelete allows removing
    ''' it, titled for example "New Task" for a type named "Task", saved, and then selected through
    ''' the tree node found by its LongID.
    ''' </summary>
    Public Sub InsertItem(ByVal DataType As Document.DataType)
        Dim sName As String
        Dim sID As String
        Dim oItem As PlanItem
        sName = "New " & DataType.Name
        sID = System.Guid.NewGuid.ToString("N").ToUpper
        oItem = CType(Me._Document.ContentModel.Data.DataGroups(DataType.Id).Add(sID), PlanItem)
        oItem.IsUserAdded = True
        oItem.Title = sName
        oItem.Save()
        Me.SelectItem(Me.GetNodeById(oItem.LongID()))
    End Sub

    Public Function CanInsert() As Boolean
        Return Me.CanInsert(TreeView.SelectedNode)
    End Function

    Public Function CanInsert(ByVal Node As TreeNode) As Boolean
        Return Not Node Is Nothing
    End Function

    Public Function CanInsert(ByVal DataType As Document.DataType) As Boolean
        Return Me.CanInsert(DataType, TreeView.SelectedNode)
    End Function

#End Region

#Region "TreeView"

    ''' <summary>
    ''' Dragging starts for every node. CanMove only decides whether the Copy effect or no effect is
    ''' offered.
    ''' </summary>
    Private Sub TreeView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeView.ItemDrag
        If Me.CanMove(CType(e.Item, TreeNode)) Then
            DoDragDrop(e.Item, DragDropEffects.Copy)
        Else
            DoDragDrop(e.Item, DragDropEffects.None)
        End If
    End Sub

#End Region

#Region "Properties"

    Private Sub PropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesToolStripMenuItem.Click
        Me.DoProperties()
    End Sub
#End Region

#Region "Notes"

    Private Sub NotesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotesToolStripMenuItem.Click
        Me.DoNotes()
    End Sub

#End Region

#Region "Commands"
    ''' <summary>
    ''' "insert" uses the parameter handlers so it receives the DataType to create. The other
    ''' commands are parameterless and act on the selected node, and "delete" always goes through
    ''' the confirmation prompt.
    ''' </summary>
    Private Function LoadCommands() As CommandCollection
        Dim oColl As CommandCollection
        Dim oCmd As CommandDelegator

        oColl = New CommandCollection()

        ' Add methods that accept one or no parameters

        oCmd = New CommandDelegator("insert")
        oCmd.EnabledParamHandler = New EnabledParamDelegate(AddressOf CanInsert)
        oCmd.ExecuteParamHandler = New ExecuteParamDelegate(AddressOf InsertItem)
        oColl.Add(oCmd)

        oColl.Add(New CommandDelegator("print", New EnabledDelegate(AddressOf CanPrint), New ExecuteDelegate(AddressOf DoPrint)))

        oColl.Add(New CommandDelegator("printPreview", New EnabledDelegate(AddressOf CanPrint), New ExecuteDelegate(AddressOf DoPrintPreview)))

        oColl.Add(New CommandDelegator("rename", New EnabledDelegate(AddressOf CanRename), New ExecuteDelegate(AddressOf Rename)))

        oColl.Add(New CommandDelegator("delete", New EnabledDelegate(AddressOf CanDelete), New ExecuteDelegate(AddressOf DeleteAfterPrompt)))

        ' Return collection
        Return oColl
    End Function
#End Region


#Region "Painting"

    ''' <summary>
    ''' Takes a sender so it can handle the outline nodes' BeginUpdate and EndUpdate events. Each
    ''' call must be paired with EndUpdate. While the nodes are rebuilt, the selection the tree
    ''' moves by itself off a removed node is no choice of the user's and navigates nowhere.
    ''' </summary>
    Protected Sub BeginUpdate(ByVal sender As Object)
        Me.TreeView.BeginUpdate()
        IgnoreSelection = True
    End Sub

    Protected Sub EndUpdate(ByVal sender As Object)
        Me.TreeView.EndUpdate()
        IgnoreSelection = False
    End Sub

#End Region

#Region "Context Menu"

    ''' <summary>
    ''' The enabled states are recomputed from the current selection each time the menu opens.
    ''' </summary>
    Private Sub MyContextMenuStrip_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyContextMenuStrip.Opening
        Me.InsertToolStripMenuItem.Enabled = Me.CanInsert()
        Me.DeleteToolStripMenuItem.Enabled = Me.CanDelete()
        Me.RenameToolStripMenuItem.Enabled = Me.CanRename()
        Me.PrintToolStripMenuItem.Enabled = Me.CanPrint()
        Me.PrintPreviewToolStripMenuItem.Enabled = Me.CanPrint()
        Me.PropertiesToolStripMenuItem.Enabled = Me.CanDoProperties()
        Me.NotesToolStripMenuItem.Enabled = Me.CanDoNotes()
    End Sub

#End Region


#Region "Outline"

    ''' <summary>
    ''' The Insert menu depends on DataItemInfo, so Document must be assigned before this call. The
    ''' tree is drawn after the menu is built.
    ''' </summary>
    Public Sub Init()
        Me.LoadInsertMenu()
        Me.DrawOutline()
    End Sub

    Protected MustOverride Function GetDataTypes() As IList(Of DataType)
    Public MustOverride Function CanInsert(ByVal DataType As Renvetro.Document.DataType, ByVal Node As System.Windows.Forms.TreeNode) As Boolean
    Public MustOverride Sub DrawOutline()

#End Region

#Region "Document"
    ''' <summary>
    ''' Declared WithEvents so subclasses can handle the document's events.
    ''' </summary>
    Protected WithEvents _Document As Renvetro.Document.IDocument
#End Region

#Region "IDocumentConsumer"
    Public Overridable Property Document() As Renvetro.Document.IDocument Implements Renvetro.Document.IDocumentConsumer.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As Renvetro.Document.IDocument)
            ' Assigning the document also refreshes DataItemInfo, or clears it when the document
            ' is Nothing. It does not redraw the tree, so Init has to be called afterwards.
            _Document = value
            If Not _Document Is Nothing Then
                Me.DataItemInfo = _Document.DataItemInfo
            Else
                Me.DataItemInfo = Nothing
            End If
        End Set
    End Property

#End Region

End Class
