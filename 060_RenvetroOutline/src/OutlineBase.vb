Imports Renvetro.Data
Imports Renvetro.Views

''' <summary>
''' Tree panel shared by the document outline and the All Items views: it holds the tree, the
''' commands, the selection (which navigates to the selected item), renaming in place, and the
''' print, properties and notes requests, which go out as events to the window that hosts it.
''' </summary>
Public Class OutlineBase
    Inherits System.Windows.Forms.UserControl
    Implements IView

    Public Event Navigate As NavigateDelegate Implements INavigator.Navigate
    Public Event SelectionChanged As EventHandler
    Public Event Print(ByVal sender As Object, ByVal e As ItemActionEventArgs)
    Public Event PrintPreview(ByVal sender As Object, ByVal e As ItemActionEventArgs)
    Public Event Properties(ByVal sender As Object, ByVal e As ItemActionEventArgs)
    Public Event Notes(ByVal sender As Object, ByVal e As ItemActionEventArgs)

    Protected Friend WithEvents TreeView As Renvetro.GUI.VistaTreeview
    Private _Commands As CommandCollection
    Private _DataItemInfo As Renvetro.Document.DataItemInfo
    Private RememberedRelation As RelationNode
    Private RememberedId As String

    ''' <summary>
    ''' While True, selection changes made by code raise no Navigate.
    ''' </summary>
    Protected IgnoreSelection As Boolean
    Protected InLabelEdit As Boolean

    Public Sub New()
        TreeView = New Renvetro.GUI.VistaTreeview
        TreeView.Dock = DockStyle.Fill
        TreeView.HideSelection = False
        TreeView.LabelEdit = True
        TreeView.AllowDrop = True
        TreeView.ImageList = New ImageList
        Controls.Add(TreeView)
    End Sub

    Public Property Commands() As CommandCollection Implements IView.Commands
        Get
            Return _Commands
        End Get
        Set(ByVal value As CommandCollection)
            _Commands = value
        End Set
    End Property

    ''' <summary>
    ''' Also loads the data types' and groups' small images, keyed by their ids, for the nodes.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DataItemInfo() As Renvetro.Document.DataItemInfo
        Get
            Return _DataItemInfo
        End Get
        Set(ByVal value As Renvetro.Document.DataItemInfo)
            _DataItemInfo = value
            TreeView.ImageList.Images.Clear()
            If value Is Nothing Then Return
            For Each t As Renvetro.Document.DataType In value.DataTypes
                If t.SmallImage IsNot Nothing Then TreeView.ImageList.Images.Add(t.Id, t.SmallImage)
            Next
            For Each g As Renvetro.Document.DataGroup In value.DataGroups
                If g.SmallImage IsNot Nothing AndAlso Not TreeView.ImageList.Images.ContainsKey(g.Id) Then TreeView.ImageList.Images.Add(g.Id, g.SmallImage)
            Next
        End Set
    End Property

#Region "Selection"

    Public Function IsItemSelected() As Boolean
        Return TypeOf TreeView.SelectedNode Is IOutlineNode
    End Function

    Public Function GetCurrentItemTitle() As String
        Dim node As IOutlineNode = TryCast(TreeView.SelectedNode, IOutlineNode)
        If node Is Nothing Then Return ""
        If node.CleanTitle <> "" Then Return node.CleanTitle
        Return node.Title
    End Function

    ''' <summary>
    ''' The section the selection lies in: the selected node's parent, or the selected node
    ''' itself when it is at the top.
    ''' </summary>
    Public Function GetCurrentParent() As IOutlineNode
        Dim node As System.Windows.Forms.TreeNode = TreeView.SelectedNode
        If node Is Nothing Then Return Nothing
        If node.Parent IsNot Nothing Then node = node.Parent
        Return TryCast(node, IOutlineNode)
    End Function

    Public Sub SelectItem(ByVal Node As System.Windows.Forms.TreeNode)
        TreeView.SelectedNode = Node
        If Node IsNot Nothing Then Node.EnsureVisible()
    End Sub

    Public Sub UnselectItem()
        Dim ignore As Boolean = IgnoreSelection
        IgnoreSelection = True
        TreeView.SelectedNode = Nothing
        IgnoreSelection = ignore
    End Sub

    Public Function GetNodeById(ByVal LongID As String) As System.Windows.Forms.TreeNode
        Return FindNode(TreeView.Nodes, Function(n As IOutlineNode) n.LongID = LongID)
    End Function

    Private Function FindNode(ByVal Nodes As System.Windows.Forms.TreeNodeCollection, ByVal Match As Func(Of IOutlineNode, Boolean)) As System.Windows.Forms.TreeNode
        For Each n As System.Windows.Forms.TreeNode In Nodes
            If TypeOf n Is IOutlineNode AndAlso Match(CType(n, IOutlineNode)) Then Return n
            Dim found As System.Windows.Forms.TreeNode = FindNode(n.Nodes, Match)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The node to select once Node is gone: its next sibling, else its previous one, else its parent.
    ''' </summary>
    Protected Function GetAnotherNode(ByVal Node As System.Windows.Forms.TreeNode) As System.Windows.Forms.TreeNode
        If Node.NextNode IsNot Nothing Then Return Node.NextNode
        If Node.PrevNode IsNot Nothing Then Return Node.PrevNode
        Return Node.Parent
    End Function

    Protected Sub RememberPositionByRelation()
        RememberPositionByRelation(TreeView.SelectedNode)
    End Sub

    Protected Sub RememberPositionByRelation(ByVal Node As System.Windows.Forms.TreeNode)
        If TypeOf Node Is IOutlineNode Then
            RememberPositionByRelation(CType(Node, IOutlineNode).RelationNode)
        Else
            RememberPositionByRelation(CType(Nothing, RelationNode))
        End If
    End Sub

    Protected Sub RememberPositionByRelation(ByVal RelationNode As RelationNode)
        RememberedRelation = RelationNode
    End Sub

    ''' <summary>
    ''' Reselects the node that now stands for the remembered relation, after the tree was rebuilt.
    ''' </summary>
    Protected Sub RestorePositionByRelation()
        Dim rn As RelationNode = RememberedRelation
        RememberedRelation = Nothing
        If rn Is Nothing Then Return
        Dim node As System.Windows.Forms.TreeNode = FindNode(TreeView.Nodes, Function(n As IOutlineNode) n.RelationNode Is rn)
        If node Is Nothing Then node = GetNodeById(rn.LongID)
        SelectItem(node)
    End Sub

    Protected Sub RememberPositionById(ByVal Node As System.Windows.Forms.TreeNode)
        If TypeOf Node Is IOutlineNode Then
            RememberedId = CType(Node, IOutlineNode).LongID
        Else
            RememberedId = Nothing
        End If
    End Sub

    Protected Sub RestorePositionById()
        Dim id As String = RememberedId
        RememberedId = Nothing
        If id Is Nothing Then Return
        SelectItem(GetNodeById(id))
    End Sub

    ''' <summary>
    ''' A selection made by the user navigates to the item; one made by code only updates the
    ''' commands' state.
    ''' </summary>
    Private Sub TreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect
        If Not IgnoreSelection AndAlso TypeOf e.Node Is IOutlineNode Then
            Dim node As IOutlineNode = e.Node
            RaiseEvent Navigate(Me, New NavigationEventArgs(node.LongID, Me, GetCurrentItemTitle()))
        End If
        RaiseEvent SelectionChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Follows navigation started elsewhere by selecting the item's node, or nothing when the
    ''' outline does not show it.
    ''' </summary>
    Public Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Implements INavigationObserver.NavigationHandler
        Dim ignore As Boolean = IgnoreSelection
        IgnoreSelection = True
        If EventArgs.Key Is Nothing Then
            SelectItem(Nothing)
        Else
            SelectItem(GetNodeById(EventArgs.Key))
        End If
        IgnoreSelection = ignore
    End Sub

#End Region

#Region "Rename"

    Private Sub TreeView_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView.BeforeLabelEdit
        InLabelEdit = True
    End Sub

    ''' <summary>
    ''' The new title goes to the item, which is saved; the item's change then retitles every
    ''' node that shows it. An empty title is refused.
    ''' </summary>
    Private Sub TreeView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView.AfterLabelEdit
        InLabelEdit = False
        If e.Label Is Nothing Then Return
        If e.Label.Trim = "" OrElse Not TypeOf e.Node Is IOutlineNode Then
            e.CancelEdit = True
            Return
        End If
        RenameItem(e.Node, e.Label.Trim)
        e.CancelEdit = True
    End Sub

    Public Sub RenameItem(ByVal Node As System.Windows.Forms.TreeNode, ByVal Title As String)
        Dim outlineNode As IOutlineNode = Node
        Dim item As Object = outlineNode.GetDataItem
        item.Title = Title
        item.Save()
        If outlineNode.CleanTitle <> Title AndAlso outlineNode.Title <> Title Then
            outlineNode.CleanTitle = Title
            outlineNode.Title = Title
        End If
    End Sub

#End Region

#Region "Print, Properties, Notes"

    Protected Sub OnDoPrint(ByVal e As ItemActionEventArgs)
        RaiseEvent Print(Me, e)
    End Sub

    Protected Sub OnDoPrintPreview(ByVal e As ItemActionEventArgs)
        RaiseEvent PrintPreview(Me, e)
    End Sub

    Public Function CanDoProperties() As Boolean
        Return IsPlanItem(TreeView.SelectedNode)
    End Function

    Public Sub DoProperties()
        If CanDoProperties() Then RaiseEvent Properties(Me, New ItemActionEventArgs(TreeView.SelectedNode))
    End Sub

    Public Function CanDoNotes() As Boolean
        Return IsPlanItem(TreeView.SelectedNode)
    End Function

    Public Sub DoNotes()
        If CanDoNotes() Then RaiseEvent Notes(Me, New ItemActionEventArgs(TreeView.SelectedNode))
    End Sub

    Private Function IsPlanItem(ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        If Not TypeOf Node Is IOutlineNode Then Return False
        Return TypeOf CType(Node, IOutlineNode).GetDataItem Is PlanItem
    End Function

#End Region

    ''' <summary>
    ''' A node may be dragged or moved when its data type allows it.
    ''' </summary>
    Public Function CanMove(ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        If Not TypeOf Node Is IOutlineNode OrElse DataItemInfo Is Nothing Then Return False
        Dim id As String = CType(Node, IOutlineNode).DataGroup.ID
        If Not DataItemInfo.DataTypes.Contains(id) Then Return False
        Return DataItemInfo.DataTypes(id).CanMove
    End Function

    ''' <summary>
    ''' Gives each node built by a factory the data type of its group, and so its icon.
    ''' </summary>
    Protected Overridable Sub NotifyOutlineFactoryEvent(ByVal sender As Object, ByVal e As OutlineFactoryEventArgs)
        If e.Action = OutlineFactoryAction.AfterNodeAdded AndAlso TypeOf e.Node Is TypeAwareOutlineNode AndAlso DataItemInfo IsNot Nothing Then
            If DataItemInfo.DataTypes.Contains(e.Node.DataGroup.ID) Then
                CType(e.Node, TypeAwareOutlineNode).DataItem = DataItemInfo.DataTypes(e.Node.DataGroup.ID)
            End If
        End If
    End Sub

End Class
