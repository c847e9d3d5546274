' Shows a TreeChartModel as a WinForms tree that the user can rearrange by drag and drop. Setting
' Model, or an Update event from the model, rebuilds the tree through TreeviewFactory. Tree nodes
' are found again by the chart node ID kept in their key and Tag. Tree selection changes are
' raised as SelectionChange, which the toolstrip controller built at Load listens to. Commands are
' built lazily unless set from outside, and are handed to the controller once both exist.
Imports System.Windows.Forms
Imports Renvetro.Views

Public Class WrappedTreeview

    Public Event SelectionChange(ByVal sender As Object)

    Private _toolStripController As Renvetro.Editor.Windows.Forms.ToolStripController
    Dim _commands As CommandCollection

    Private WithEvents _model As TreeChartModel
    Private _selecteditem As TreeChartNode
    Private _toolStripList As List(Of System.Windows.Forms.ToolStrip)

    Public Sub New()
        InitializeComponent()
        AddHandler Load, AddressOf WrappedTreeview_Load
    End Sub

    ''' <summary>
    ''' Fills the designer's toolstrip with the editing buttons and ties them to the commands, whose
    ''' enabled states follow the selection.
    ''' </summary>
    Private Sub WrappedTreeview_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        _toolStripList = CreateToolstrips(New WrappedTreeviewToolstripFactory(ToolStrip1))
        _toolStripController = CreateToolStripController(_toolStripList)
        ' Commands assigned before Load are forwarded here, because the setter can only pass them
        ' on once the controller exists; commands that were never set are not created at this
        ' point.
        If _commands IsNot Nothing Then _toolStripController.Commands = _commands
        AddHandler SelectionChange, AddressOf _toolStripController.NotifySelectionChange
    End Sub

    Public Property Model() As TreeChartModel
        Get
            Return _model
        End Get
        Set(ByVal value As TreeChartModel)
            _model = value
            ' Replacing the model rebuilds the tree at once, and WithEvents moves the Update
            ' subscription over to the new model.
            RefreshTreeview()
        End Set
    End Property

    Public Property SelectedItem() As TreeChartNode
        Get
            Return _selecteditem
        End Get
        Set(ByVal value As TreeChartNode)
            ' The stored item changes even when no tree node carries its ID; in that case the
            ' visible selection stays where it was.
            _selecteditem = value
            If Not _selecteditem Is Nothing Then
                Dim tn As TreeNode = SelectSingleNode(_selecteditem.ID)
                If Not tn Is Nothing Then
                    TreeView1.SelectedNode = tn
                End If
            End If
        End Set
    End Property

    Public Function SelectSingleNode(ByVal key As String) As TreeNode
        Return SelectSingleNodeSub(key, TreeView1.Nodes)
    End Function
    ''' <summary>
    ''' Depth-first search by key in which each level is checked with ContainsKey before descending,
    ''' so a match at a shallower level wins over a deeper one. Returns Nothing when no node has
    ''' that key.
    ''' </summary>
    Private Function SelectSingleNodeSub(ByVal key As String, ByVal nodes As TreeNodeCollection) As TreeNode
        Dim tn As TreeNode = Nothing
        If nodes.ContainsKey(key) Then
            tn = nodes.Item(key)
        Else
            For Each n As TreeNode In nodes
                tn = SelectSingleNodeSub(key, n.Nodes)
                If Not tn Is Nothing Then
                    Exit For
                End If

            Next
        End If
        Return tn
    End Function

    Public Sub RefreshTreeview()
        If _model Is Nothing Then
            TreeView1.SelectedNode = Nothing
            TreeView1.Nodes.Clear()
        Else
            Dim tf As New TreeviewFactory(_model.Nodes, TreeView1.Nodes)
            tf.CreateNodeCollection()
        End If
    End Sub

    Private Function CreateToolstrips(ByVal tsFactory As Renvetro.Editor.IToolStripFactory) As List(Of ToolStrip)
        Dim tsList As List(Of ToolStrip) = Nothing

        tsList = tsFactory.GetDefaultToolStrips()
        Return tsList
    End Function


    Private Sub AddToolstripsToToolstripPanel(ByVal toolStrips As List(Of ToolStrip), ByVal targetToolStripPanel As ToolStripPanel)
        targetToolStripPanel.Controls.Clear()
        For Each s As ToolStrip In toolStrips
            targetToolStripPanel.Controls.Add(s)
        Next
    End Sub


    Private Function CreateToolStripController(ByVal tsList As List(Of ToolStrip)) As Renvetro.Editor.Windows.Forms.ToolStripController
        Dim tsc As New Renvetro.Editor.Windows.Forms.ToolStripController(tsList)
        Return tsc
    End Function

    Public Property Commands() As CommandCollection
        Get
            ' Built from whatever model is set at the first read; a later change of Model does not
            ' rebuild it.
            If _commands Is Nothing Then
                Dim cF As New TreeviewCommandFactory(_model, Me)
                _commands = cF.CreateDefaultCollection()
            End If
            Return _commands
        End Get
        Set(ByVal value As CommandCollection)
            _commands = value
            ' Before Load the controller does not exist yet, so the value is only stored here and
            ' the Load handler forwards it.
            If Not _commands Is Nothing AndAlso Not _toolStripController Is Nothing Then
                _toolStripController.Commands = _commands
            End If
        End Set
    End Property

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        RaiseEvent SelectionChange(Me)
    End Sub

    Public ReadOnly Property Treeview() As TreeView
        Get
            Return TreeView1
        End Get
    End Property

    Private Sub TreeView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragDrop
        ' Check that there is a TreeNode being dragged.
        If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then Return
        Dim d As TreeView = CType(sender, TreeView)
        Dim dordered As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
        ' The drop target is the node that DragOver last selected under the cursor, not a hit test
        ' at the drop point.
        Dim dtarget As TreeNode = d.SelectedNode

        Dim dord As TreeChartNode
        Dim dtar As TreeChartNode = Nothing

        dord = _model.Nodes.SelectSingleNode(CType(dordered.Tag, String))
        If Not dtarget Is Nothing Then dtar = _model.Nodes.SelectSingleNode(CType(dtarget.Tag, String))

        ' This handler changes only the model, not the TreeView. With no target node nothing
        ' moves, but the dragged item still becomes the selection.
        If Not dtar Is Nothing Then CType(dtar, Renvetro.Data.ISetRelation(Of TreeChartNode)).AppendChild(dord, True)
        SelectedItem = dord
    End Sub

    Private Sub TreeView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragEnter
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub TreeView1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragOver
        ' Check that there is a TreeNode being dragged.
        If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then Return
        Dim tar As TreeView = DirectCast(sender, TreeView)
        Dim d As TreeView = CType(sender, TreeView)
        Dim targetPoint As Point = d.PointToClient(New Point(e.X, e.Y))
        Dim targetNode As TreeNode = tar.GetNodeAt(targetPoint)
        Dim ordNode As TreeNode

        If tar IsNot targetNode Then
            ' Selecting the node under the cursor both highlights it and records it as the drop
            ' target that DragDrop reads.
            tar.SelectedNode = targetNode
            ordNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
            ' Walks from the hovered node up to the root. If the dragged node lies on that path,
            ' the drop would put a node inside its own subtree, so the move is refused. For
            ' example, dragging A onto its grandchild C finds A after two Parent steps.
            While Not targetNode Is Nothing
                If targetNode Is ordNode Then
                    e.Effect = DragDropEffects.None
                    Return
                End If
                targetNode = targetNode.Parent
            End While
        End If
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub TreeView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeView1.ItemDrag
        ' Starts the drag with the TreeNode itself as the data, which the other handlers look for
        ' under the TreeNode type name.
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub _model_Update(ByVal sender As Object) Handles _model.Update
        Me.RefreshTreeview()
    End Sub
End Class
