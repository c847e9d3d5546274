' Shows wizard steps as a TreeView outline and keeps it in step with the steps' property changes.
' Assigning OutlineItems rebuilds everything. Each non-virtual step is registered in AllItems
' under a unique key and subscribed to, and a node is created only when the step is enabled,
' navigatable and within MaxVisibleLevel. Virtual steps get no node, and their children are added
' where the step would have been. Expansion and collapse by mouse or keyboard are cancelled.
' Code-driven changes get through by setting AllowNodeToExpand, AllowNodeToCollapse or
' PermissionToSelect just around each call. IgnoreClick keeps code-driven selections from raising
' ShowItem, whose handler can cancel a selection.
Option Explicit On
Option Strict On

Imports System.ComponentModel

Public Class TreeviewOutlineController
    Implements IWizardOutline

    ''' <summary>
    ''' The node's Name is set to the step key so that Nodes.Find in SelectItem can locate it. Its
    ''' state image is the step's aggregated status shifted by one.
    ''' </summary>
    Private Class TreeNodeStep
        Inherits TreeNode
        Public [Step] As IStep
        Public Sub New(ByVal [Step] As IStep)
            MyBase.New([Step].Title)
            Me.Step = [Step]
            Me.Name = [Step].Key
            UpdateStatus()
        End Sub
        Public Sub UpdateStatus()
            StateImageIndex = CInt(GetTaskStatus(Me.Step)) + 1
        End Sub
    End Class
    Public WithEvents Treeview As TreeView
    ''' <summary>
    ''' Holds the one node that code is about to select; BeforeSelect lets that selection through
    ''' and then resets the field.
    ''' </summary>
    Public PermissionToSelect As TreeNode = Nothing

    ''' <summary>
    ''' Steps whose Level is above this get no node, and their children are not walked from that
    ''' branch.
    ''' </summary>
    Public Property MaxVisibleLevel As Integer = 2
    '' <summary>If the user selects an item in a branch lower than this, all of our ancestors will keep the immediate previous selection (excluding these topmost ones).</summary>
    Public Property AlwaysVisibleLevel As Integer = 1
    Public Property ShowStatuses As Boolean = True

    Private _Items As ISteps
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property OutlineItems As IWizardSteps Implements IWizardOutline.OutlineItems
        Get
            Return _Items
        End Get
        Set(ByVal Value As IWizardSteps)
            ' The value must implement ISteps or the cast fails. Assigning Nothing keeps the
            ' current tree and subscriptions.
            _Items = CType(Value, ISteps)
            If Value IsNot Nothing Then Redraw(True)
        End Set
    End Property
    ''' <summary>
    ''' Unsubscribes from every registered step and empties the tree; it does nothing when no items
    ''' have been registered yet.
    ''' </summary>
    Public Sub Clear() Implements IWizardOutline.Clear
        If AllItems IsNot Nothing Then
            For Each [Step] As IStep In AllItems.Values
                RemoveHandler [Step].PropertyChanged, AddressOf Step_PropertyChanged
            Next
            AllItems = Nothing
            ClearForRedraw()
        End If
    End Sub
    ''' <summary>
    ''' Drops the nodes and the step-to-node map but keeps AllItems and its subscriptions, which is
    ''' what a non-initializing Redraw needs.
    ''' </summary>
    Private Sub ClearForRedraw()
        AllNodes = Nothing
        Treeview.SelectedNode = Nothing
        Treeview.Nodes.Clear()
    End Sub

    ''' <summary>
    ''' The previously selected step is reselected after the rebuild through PermissionToSelect,
    ''' with IgnoreClick set so ShowItem is not raised. If that step no longer has a node, the tree
    ''' is left with no selection.
    ''' </summary>
    Private Sub Redraw(ByVal Initialize As Boolean)
        Dim SelectedStep As IStep = Nothing
        If Treeview.SelectedNode IsNot Nothing Then
            SelectedStep = CType(Treeview.SelectedNode, TreeNodeStep).Step
        End If
        Treeview.BeginUpdate()
        If Initialize Then
            Clear()
            AllItems = New Dictionary(Of String, IStep)
        Else
            ClearForRedraw()
        End If
        AllNodes = New Dictionary(Of IStep, TreeNode)
        AddSteps(_Items, Treeview.Nodes, Initialize)
        Treeview.EndUpdate()
        If SelectedStep IsNot Nothing Then
            IgnoreClick = True
            If AllNodes.ContainsKey(SelectedStep) Then
                PermissionToSelect = AllNodes(SelectedStep)
                Treeview.SelectedNode = PermissionToSelect
            End If
            IgnoreClick = False
        End If
    End Sub

    Private AllNodes As Dictionary(Of IStep, TreeNode)
    Private AllItems As Dictionary(Of String, IStep)
    ''' <summary>
    ''' Nodes is Nothing when the parent step is hidden; then only registration happens, and no
    ''' nodes are built.
    ''' </summary>
    Private Sub AddSteps(ByVal Steps As ISteps, ByVal Nodes As TreeNodeCollection, ByVal Initialize As Boolean)
        For Each [Step] As IStep In Steps
            If [Step].Virtual Then
                If [Step].Children IsNot Nothing AndAlso TypeOf [Step].Children Is ISteps Then
                    AddSteps(CType([Step].Children, ISteps), Nodes, Initialize)
                End If
            Else
                If Initialize Then
                    Dim Key As String = [Step].Key
                    Dim n As Integer = 0
                    ' The step's own Key is rewritten until it is unused. Three steps keyed "a"
                    ' end up as "a", "a1" and "a2", and a clash with an existing "a1" moves on to
                    ' "a2".
                    Do While AllItems.ContainsKey([Step].Key)
                        n = n + 1
                        [Step].Key = Key & n.ToString
                    Loop
                    AllItems.Add([Step].Key, [Step])
                    AddHandler [Step].PropertyChanged, AddressOf Step_PropertyChanged
                End If
                If [Step].Level <= MaxVisibleLevel Then
                    If [Step].Enabled AndAlso [Step].Navigatable AndAlso Nodes IsNot Nothing Then
                        Dim Node As New TreeNodeStep([Step])
                        If Not ShowStatuses Then Node.StateImageIndex = -1
                        Nodes.Add(Node)
                        AllNodes.Add([Step], Node)
                        If [Step].Children IsNot Nothing AndAlso TypeOf [Step].Children Is ISteps Then
                            AddSteps(CType([Step].Children, ISteps), Node.Nodes, Initialize)
                            ' With the default AlwaysVisibleLevel of 1, only steps whose Level is
                            ' below 1 start expanded. Deeper ones collapse together with all their
                            ' descendants. The Allow fields are set just around the call so the
                            ' Before handlers let it through.
                            If [Step].Level < AlwaysVisibleLevel Then
                                AllowNodeToExpand = Node
                                Node.Expand()
                                AllowNodeToExpand = Nothing
                            Else
                                AllowNodeToCollapse = Node
                                Node.Collapse(True)
                                AllowNodeToCollapse = Nothing
                            End If
                        End If
                    ElseIf Initialize AndAlso [Step].Children IsNot Nothing AndAlso TypeOf [Step].Children Is ISteps Then
                        AddSteps(CType([Step].Children, ISteps), Nothing, Initialize)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' A step becoming visible triggers a rebuild without re-registration. A step becoming hidden
    ''' loses its node, and its parent's status is refreshed because the aggregate counts only
    ''' enabled, navigatable children.
    ''' </summary>
    Private Sub Step_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Dim [Step] As IStep = DirectCast(sender, IStep)
        Select Case e.PropertyName
            Case "Title"
                If AllNodes.ContainsKey([Step]) Then
                    AllNodes([Step]).Text = [Step].Title
                End If
            Case "Navigatable", "Enabled"
                If [Step].Enabled AndAlso [Step].Navigatable Then
                    If Not AllNodes.ContainsKey([Step]) Then Redraw(False)
                Else
                    If AllNodes.ContainsKey([Step]) Then
                        AllNodes([Step]).Remove()
                        If [Step].Parent IsNot Nothing Then RefreshCheckedState([Step].Parent)
                        AllNodes.Remove([Step])
                    End If
                End If
            Case "Status"
                RefreshCheckedState([Step])
        End Select
    End Sub
    ''' <summary>
    ''' Status is aggregated from children, so each ancestor's image is refreshed up to the root.
    ''' Nothing is updated while ShowStatuses is False.
    ''' </summary>
    Private Sub RefreshCheckedState(ByVal Item As IStep)
        If _showStatuses Then
            If AllNodes.ContainsKey(Item) Then
                CType(AllNodes(Item), TreeNodeStep).UpdateStatus()
            End If
            If Item.Parent IsNot Nothing Then
                RefreshCheckedState(Item.Parent)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The step's own status is combined with the aggregated status of each enabled, navigatable
    ''' child, and NotApplicable entries are skipped. The result stays NotStarted only while every
    ''' counted status is NotStarted, and Complete only while all are Complete; any mix yields
    ''' InProgress. For example, a NotApplicable step with children Complete then NotStarted becomes
    ''' Complete and then InProgress.
    ''' </summary>
    Private Shared Function GetTaskStatus(ByVal ReferenceItem As IStep) As TaskStatusEnum
        Dim Status As TaskStatusEnum = TaskStatusEnum.NotApplicable
        If TypeOf ReferenceItem Is ITaskStatus Then
            Status = CType(ReferenceItem, ITaskStatus).Status
        End If
        If TypeOf ReferenceItem.Children Is ISteps Then
            For Each [Step] As IStep In CType(ReferenceItem.Children, ISteps)
                If [Step].Enabled AndAlso [Step].Navigatable Then
                    Dim ChildStatus As TaskStatusEnum = GetTaskStatus([Step])
                    If ChildStatus <> TaskStatusEnum.NotApplicable Then
                        If ChildStatus = TaskStatusEnum.NotStarted AndAlso (Status = TaskStatusEnum.NotStarted OrElse Status = TaskStatusEnum.NotApplicable) Then
                            Status = TaskStatusEnum.NotStarted
                        ElseIf ChildStatus = TaskStatusEnum.Complete AndAlso (Status = TaskStatusEnum.Complete OrElse Status = TaskStatusEnum.NotApplicable) Then
                            Status = TaskStatusEnum.Complete
                        Else
                            Status = TaskStatusEnum.InProgress
                        End If
                    End If
                End If
            Next
        End If
        Return Status
    End Function

    '' <summary>The system went to the first enabled item whenever any selection was made, then selected the second enabled item and it entered this sub recursively, so we need a flag to cancel less severely (with no message) and to ignore the unselection process at the end of the second round.</summary>
    Private IgnoreClick As Boolean

    ''' <summary>
    ''' Selects the node for the item without raising ShowItem. When no node matches an IStep, its
    ''' parents are tried in turn, and the tree is unselected when none has a node.
    ''' </summary>
    Public Sub SelectItem(ByVal Item As IWizardStep) Implements IWizardOutline.SelectItem
        IgnoreClick = True
        If Item Is Nothing Then
            UnSelectItem()
        Else
            Do
                ' Searches the whole tree, not just the top level, because Find is called with
                ' searchAllChildren set to True.
                Dim Nodes() As TreeNode = Treeview.Nodes.Find(Item.Key, True)
                ' Find ignores letter case, so only a node whose name matches the key exactly is
                ' taken.
                Dim Match As TreeNode = Array.Find(Nodes, Function(Candidate As TreeNode) Candidate.Name = Item.Key)
                If Match IsNot Nothing Then
                    ' Keys were made unique when the tree was built, so the exact match is the
                    ' only one.
                    PermissionToSelect = Match
                    Treeview.SelectedNode = PermissionToSelect
                    Exit Do
                Else
                    If TypeOf Item Is IStep Then
                        Item = CType(Item, IStep).Parent
                    End If
                    If Item Is Nothing Then
                        UnSelectItem()
                        Exit Do
                    End If
                End If
            Loop
        End If
        IgnoreClick = False
    End Sub
    Public Event ShowItem As IWizardOutline.ShowItemEventHandler Implements IWizardOutline.ShowItem
    Public CurrentItem As IStep
    ''' <summary>
    ''' Clears the selection and CurrentItem, then collapses every node at or below the
    ''' AlwaysVisibleLevel threshold.
    ''' </summary>
    Public Sub UnSelectItem() Implements IWizardOutline.UnSelectItem
        Treeview.SelectedNode = Nothing
        CurrentItem = Nothing
        CollapseAll()
    End Sub

    ''' <summary>
    ''' Records the selected step and expands the path down to it while collapsing the other managed
    ''' branches.
    ''' </summary>
    Private Sub Treeview_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Treeview.AfterSelect
        CurrentItem = DirectCast(e.Node, TreeNodeStep).Step
        ExpandSelection()
    End Sub

    '' <summary>AllowNodeToExpand is only assigned so it receives the specific one node that is allowed to expand right now.</summary>
    Private AllowNodeToExpand As TreeNode
    '' <summary>AllowNodeToCollapse is only assigned so it receives the specific one node that is allowed to collapse right now.</summary>
    Private AllowNodeToCollapse As TreeNode

    ''' <summary>
    ''' Mouse and keyboard collapses are always refused. A programmatic collapse passes only for the
    ''' node held in AllowNodeToCollapse.
    ''' </summary>
    Private Sub Treeview_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Treeview.BeforeCollapse
        Select Case e.Action
            Case TreeViewAction.ByKeyboard, TreeViewAction.ByMouse
                e.Cancel = True
            Case TreeViewAction.Collapse
                e.Cancel = Not (e.Node Is AllowNodeToCollapse)
        End Select
    End Sub
    Private Sub Treeview_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Treeview.BeforeExpand
        Select Case e.Action
            Case TreeViewAction.ByKeyboard, TreeViewAction.ByMouse
                e.Cancel = True
            Case TreeViewAction.Expand
                e.Cancel = Not (e.Node Is AllowNodeToExpand)
        End Select
    End Sub
    ''' <summary>
    ''' A selection with action Unknown, as when code sets SelectedNode, passes only for
    ''' PermissionToSelect. Any other selection raises ShowItem unless IgnoreClick is set, and the
    ''' handler's Cancel decides.
    ''' </summary>
    Private Sub Treeview_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Treeview.BeforeSelect
        If e.Action = TreeViewAction.Unknown AndAlso PermissionToSelect IsNot e.Node Then
            e.Cancel = True
        Else
            PermissionToSelect = Nothing
            If Not IgnoreClick Then
                Dim ea As New WizardOutlineShowItemEventArgs(CType(e.Node, TreeNodeStep).Step)
                RaiseEvent ShowItem(Me, ea)
                e.Cancel = ea.Cancel
            End If
        End If
    End Sub

    ''' <summary>
    ''' A node counts as its own ancestor, so the selected node itself is expanded as well.
    ''' </summary>
    Private Function IsAncestor(ByVal Node As TreeNode, ByVal OfNode As TreeNode) As Boolean
        Do
            If OfNode Is Node Then Return True
            OfNode = OfNode.Parent
        Loop While OfNode IsNot Nothing
        Return False
    End Function

    Private Sub ExpandSelection()
        Treeview.SuspendLayout()
        ExpandSelection(Treeview.Nodes)
        Treeview.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Only nodes with Level+1 at or above AlwaysVisibleLevel are managed. With the value 2, root
    ''' nodes (Level 0) keep their state from the build and only their children are visited.
    ''' Collapse(False) leaves the collapsed node's children in their own state.
    ''' </summary>
    Private Sub ExpandSelection(ByVal Nodes As TreeNodeCollection)
        For Each Node As TreeNode In Nodes
            If Node.Level + 1 >= AlwaysVisibleLevel Then
                Dim IsVertycalSelection As Boolean = IsAncestor(Node, Treeview.SelectedNode)
                If IsVertycalSelection Then
                    If Not Node.IsExpanded Then
                        AllowNodeToExpand = Node
                        Node.Expand()
                        AllowNodeToExpand = Nothing
                    End If
                    ExpandSelection(Node.Nodes)
                ElseIf Node.IsExpanded Then
                    AllowNodeToCollapse = Node
                    Node.Collapse(False)
                    AllowNodeToCollapse = Nothing
                End If
            Else
                ExpandSelection(Node.Nodes)
            End If
        Next
    End Sub
    Private Sub CollapseAll()
        Treeview.SuspendLayout()
        CollapseAll(Treeview.Nodes)
        Treeview.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Managed nodes are collapsed without descending further. Shallower nodes are left as they are
    ''' and only their children are visited.
    ''' </summary>
    Private Sub CollapseAll(ByVal Nodes As TreeNodeCollection)
        For Each Node As TreeNode In Nodes
            If Node.Level + 1 >= AlwaysVisibleLevel Then
                AllowNodeToCollapse = Node
                Node.Collapse(False)
                AllowNodeToCollapse = Nothing
            Else
                CollapseAll(Node.Nodes)
            End If
        Next
    End Sub


End Class
