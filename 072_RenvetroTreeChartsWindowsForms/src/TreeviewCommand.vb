' Carries out the tree chart editor's commands on a TreeChartModel, driven by the selection in a
' WrappedTreeview. Each instance is bound to one string ID. Enabled checks the parent and siblings
' of the selected TreeView node to decide whether that ID applies, and Execute dispatches the ID
' to a private method. Those methods find the model node for the selected view node by passing its
' Tag to SelectSingleNode and then change the model. Most of them then call RefreshTreeview and
' set SelectedItem, so the view is rebuilt and the selection follows the edited node.
Imports Renvetro.Views
Imports Renvetro.TreeCharts.Nodes

Public Class TreeviewCommand
    Implements ICommand

    Private _id As String
    Private _value As Object
    Private _model As TreeChartModel
    Private _treeview As Renvetro.TreeCharts.Windows.Forms.WrappedTreeview

    Public Sub New(ByVal id As String, ByVal model As TreeChartModel, ByVal treeview As Renvetro.TreeCharts.Windows.Forms.WrappedTreeview)
        _id = id
        _model = model
        _treeview = treeview
    End Sub

    Property Model() As TreeChartModel
        Get
            Return _model
        End Get
        Set(ByVal value As TreeChartModel)
            _model = value
        End Set
    End Property

    ''' <summary>
    ''' Only the move and delete IDs depend on the selection. rename, insertName and any unknown ID
    ''' always report enabled.
    ''' </summary>
    Public Function Enabled() As Boolean Implements ICommand.Enabled
        Select Case _id
            Case "demote", "promote", "moveUp", "moveDown", "delete"
                Return MoveButtonEnabled(_id)
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Reads the parent, previous sibling and next sibling of the selected view node. promote needs
    ''' a grandparent: with root R &gt; A &gt; B it is on for B (parent A, whose parent is R) and
    ''' off for A (parent R has no parent). demote and moveUp need a previous sibling, moveDown
    ''' needs a next one, and delete needs a parent, so the root cannot be deleted. With no
    ''' selection the first access throws, the exception is caught, and the function ends with its
    ''' default False.
    ''' </summary>
    Private Function MoveButtonEnabled(ByVal moveID As String) As Boolean
        Try
            Dim parent As System.Windows.Forms.TreeNode = _treeview.TreeView1.SelectedNode.Parent
            Dim prev As System.Windows.Forms.TreeNode = _treeview.TreeView1.SelectedNode.PrevNode
            Dim nextt As System.Windows.Forms.TreeNode = _treeview.TreeView1.SelectedNode.NextNode

            Select Case moveID
                Case "promote"
                    If parent Is Nothing Then
                        Return False
                    Else
                        Return parent.Parent IsNot Nothing
                    End If
                Case "demote", "moveUp"
                    Return prev IsNot Nothing
                Case "moveDown"
                    Return nextt IsNot Nothing
                Case "insertName"
                    Return parent IsNot Nothing
                Case "delete"
                    Return parent IsNot Nothing
            End Select
        Catch ex As Exception
            'do nothing
        End Try
    End Function

    ''' <summary>
    ''' demote maps to MoveRight and promote maps to MoveLeft. IDs outside the list are ignored.
    ''' </summary>
    Public Sub Execute() Implements Renvetro.Views.ICommand.Execute
        With Me
            Select Case .ID
                Case "demote"
                    Me.MoveRight()
                Case "promote"
                    Me.MoveLeft()
                Case "moveDown"
                    Me.MoveDown()
                Case "moveUp"
                    Me.MoveUp()
                Case "delete"
                    Me.Delete()
                Case "insertName"
                    Me.Insert()
                Case "rename"
                    Me.Rename()
                Case Else
                    'do nothing
            End Select
        End With
    End Sub

    Private Sub Insert()
        ' With entries but no selection there is no place for a new one, so nothing is asked.
        If _model.Nodes.Count > 0 AndAlso _treeview.TreeView1.SelectedNode Is Nothing Then Exit Sub
        Dim ins As New Global.Renvetro.TreeCharts.Windows.Forms.InsertName
        Select Case ins.ShowDialog
            Case System.Windows.Forms.DialogResult.Cancel
                'do nothing

            Case System.Windows.Forms.DialogResult.OK
                Dim node As New TreeChartNode
                node.Title = ins.TextBox1.Text
                node.Subtitle = ins.TextBox2.Text
                ' An empty model takes the new node as its first entry. Otherwise a root selection
                ' gets the new node as a child, and any other selection passes it to InsertBefore
                ' on the selected model node.
                If _model.Nodes.Count = 0 Then
                    _model.Nodes.Add(node)
                Else
                    Dim currentNode As TreeChartNode = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.Tag)
                    If currentNode.ParentNode Is Nothing Then
                        currentNode.AppendChild(node, False)
                    Else
                        currentNode.InsertBefore(node, False)
                    End If
                End If
                _treeview.SelectedItem = node
        End Select
    End Sub

    Private Sub Rename()
        ' A tree node must be selected. Without a selection nothing is done.
        If _treeview.TreeView1.SelectedNode Is Nothing Then Exit Sub
        Dim node As TreeChartNode = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.Tag)
        Dim ins As New Global.Renvetro.TreeCharts.Windows.Forms.Rename
        ins.TextBox1.Text = node.Title
        ins.TextBox2.Text = node.Subtitle
        Select Case ins.ShowDialog
            Case System.Windows.Forms.DialogResult.Cancel
                'do nothing

            Case System.Windows.Forms.DialogResult.OK
                ' On OK the dialog's fields are written back to the model node, the view is
                ' rebuilt from the model, and the node is selected again.
                node.Title = ins.TextBox1.Text
                node.Subtitle = ins.TextBox2.Text
                _treeview.RefreshTreeview()
                _treeview.SelectedItem = node
        End Select
    End Sub

    Private Sub Delete()
        Try
            Dim node As TreeChartNode = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.Tag)
            ' The node to select afterwards is picked before removal, while the view still holds
            ' the old siblings: the previous sibling first, then the next sibling, then the
            ' parent. For a root with no siblings, reading Parent.Tag throws before anything is
            ' removed, and the catch leaves the model unchanged.
            Dim nodeToSelect As TreeChartNode
            If _treeview.TreeView1.SelectedNode.PrevNode IsNot Nothing Then
                nodeToSelect = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.PrevNode.Tag)
            ElseIf _treeview.TreeView1.SelectedNode.NextNode IsNot Nothing Then
                nodeToSelect = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.NextNode.Tag)
            Else
                nodeToSelect = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.Parent.Tag)
            End If
            If node IsNot Nothing Then
                node.Remove()
            End If
            _treeview.RefreshTreeview()
            _treeview.SelectedItem = nodeToSelect
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Demote makes the previous sibling the new parent: with siblings A and B, and B selected, B
    ''' is appended to A as a child. Without a previous sibling, PrevNode.Tag throws and the model
    ''' stays as it was.
    ''' </summary>
    Private Sub MoveRight()
        Try
            Dim node As TreeChartNode = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.Tag)
            Dim parentNode As TreeChartNode = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.PrevNode.Tag)
            If parentNode IsNot Nothing Then
                parentNode.AppendChild(node, True)
            End If
            _treeview.RefreshTreeview()
            _treeview.SelectedItem = node
        Catch ex As Exception
            'will throw an error in the case did not find a next node
        End Try
    End Sub

    ''' <summary>
    ''' Promote calls InsertAfter on the model node of the selected node's parent, so with R &gt; A
    ''' &gt; B, promoting B calls A.InsertAfter with B.
    ''' </summary>
    Private Sub MoveLeft()
        Try
            Dim node As TreeChartNode = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.Tag)
            Dim GrandPaNode As TreeChartNode = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.Parent.Tag)
            If GrandPaNode IsNot Nothing Then
                GrandPaNode.InsertAfter(node, True)
            End If
            _treeview.RefreshTreeview()
            _treeview.SelectedItem = node
        Catch ex As Exception
            'will throw an error in the case did not find a next node
        End Try
    End Sub

    ''' <summary>
    ''' The node is handed to InsertAfter on its next sibling. For the last sibling, NextNode.Tag
    ''' throws before the model changes.
    ''' </summary>
    Private Sub MoveDown()
        Try
            Dim node As TreeChartNode = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.Tag)
            Dim siblingNode As TreeChartNode = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.NextNode.Tag)
            If siblingNode IsNot Nothing Then
                siblingNode.InsertAfter(node, True)
            End If
            _treeview.RefreshTreeview()
            _treeview.SelectedItem = node
        Catch ex As Exception
            'will throw an error in the case did not find a next node
        End Try
    End Sub

    ''' <summary>
    ''' The node is handed to InsertBefore on its previous sibling. For the first sibling,
    ''' PrevNode.Tag throws before the model changes.
    ''' </summary>
    Private Sub MoveUp()
        Try
            Dim node As TreeChartNode = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.Tag)
            Dim siblingNode As TreeChartNode = _model.Nodes.SelectSingleNode(_treeview.TreeView1.SelectedNode.PrevNode.Tag)
            If siblingNode IsNot Nothing Then
                siblingNode.InsertBefore(node, True)
            End If
            _treeview.RefreshTreeview()
            _treeview.SelectedItem = node
        Catch ex As Exception
            'will throw an error in the case did not find a next node
        End Try
    End Sub

    ''' <summary>
    ''' The argument is ignored, and both Execute overloads run the same dispatch.
    ''' </summary>
    Public Sub Execute(ByVal args As Object) Implements Renvetro.Views.ICommand.Execute
        Execute()
    End Sub

    Public Event AfterExecute As Renvetro.Views.ICommand.AfterExecuteEventHandler Implements Renvetro.Views.ICommand.AfterExecute

    Public Property ID() As String Implements Renvetro.Views.ICommand.ID
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Function State() As Boolean Implements Renvetro.Views.ICommand.State
        'do nothing this is a push command
        Return False
    End Function

    Public Function Value() As Object Implements Renvetro.Views.ICommand.Value
        Return _value
    End Function

    ''' <summary>
    ''' Delegates to the parameterless Enabled and ignores args.
    ''' </summary>
    Public Function Enabled(ByVal args As Object) As Boolean Implements Renvetro.Views.ICommand.Enabled
        Return Me.Enabled()
    End Function
End Class
