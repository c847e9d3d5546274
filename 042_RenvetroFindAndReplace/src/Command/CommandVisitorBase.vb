Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Global.Renvetro.Data.Command

    ''' <summary>
    ''' A command holding state that can be dropped, such as an open dialog or a search position.
    ''' </summary>
    <CLSCompliant(True)> _
    Public Interface IClearable
        Sub Clear()
    End Interface

    ''' <summary>
    ''' A command that walks the plan outline, as find, replace and spellcheck do. The walk starts
    ''' at the node the host gives through GetStartNode and goes in outline order (a node, then its
    ''' children, then its next sibling) to the end of its outline. Each node goes to ProcessNode;
    ''' a derived command sets Handled to stop there, and Execute(node) later resumes after that
    ''' node. A walk that reaches the end sets Finished. The base ProcessNode brings the node up in
    ''' the host through VisitorNavigate and takes the editor view it returns as View.
    ''' </summary>
    Public MustInherit Class CommandVisitorBase
        Implements Renvetro.Views.ICommand
        Implements IClearable

        Public Event AfterExecute(ByVal sender As Object) Implements Renvetro.Views.ICommand.AfterExecute
        Public Event VisitorNavigate(ByVal sender As Object, ByVal e As VisitorNavigateEventArgs)
        Public Event GetStartNode(ByVal sender As Object, ByVal e As GetStartNodeEventArgs)
        Public Event ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)

        Private _id As String
        Private _view As Object
        Private _handled As Boolean
        Private _finished As Boolean
        Private _startNode As IOutlineNode
        Private _startNodeSiblings As IOutlineNodeCollection
        Private _planItem As Object

#Region " Properties "

        Public Property ID() As String Implements Renvetro.Views.ICommand.ID
            Get
                Return _id
            End Get
            Set(ByVal value As String)
                _id = value
            End Set
        End Property

        ''' <summary>
        ''' The view the command works in, usually the editor showing the current node.
        ''' </summary>
        Public Overridable Property View() As Object
            Get
                Return _view
            End Get
            Set(ByVal value As Object)
                _view = value
            End Set
        End Property

        ''' <summary>
        ''' Set by ProcessNode to stop the walk at the current node.
        ''' </summary>
        Public Overridable Property Handled() As Boolean
            Get
                Return _handled
            End Get
            Set(ByVal value As Boolean)
                _handled = value
            End Set
        End Property

        ''' <summary>
        ''' True once a walk has reached the end of the outline.
        ''' </summary>
        Public Property Finished() As Boolean
            Get
                Return _finished
            End Get
            Set(ByVal value As Boolean)
                _finished = value
            End Set
        End Property

        Public ReadOnly Property StartNode() As IOutlineNode
            Get
                Return _startNode
            End Get
        End Property

        ''' <summary>
        ''' The data item of the node being processed. Typed as Object, so its members are reached
        ''' late-bound.
        ''' </summary>
        Public Property PlanItem() As Object
            Get
                Return _planItem
            End Get
            Set(ByVal value As Object)
                _planItem = value
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Sets where the next walk starts, with the nodes it walks (Nothing: the whole outline of
        ''' the start node). Nothing as start node makes the next Execute ask the host again.
        ''' </summary>
        Public Sub SetStartNode(ByVal node As IOutlineNode, ByVal siblings As IOutlineNodeCollection)
            _startNode = node
            _startNodeSiblings = siblings
        End Sub

        ''' <summary>
        ''' Walks from the start node, asking the host for it first when none is set. With no start
        ''' node, or when the host cancels, the command is finished at once.
        ''' </summary>
        Public Overridable Sub Execute() Implements Renvetro.Views.ICommand.Execute
            If _startNode Is Nothing Then
                Dim e As New GetStartNodeEventArgs
                RaiseEvent GetStartNode(Me, e)
                If e.Cancel OrElse e.StartNode Is Nothing Then
                    Me.Finished = True
                    Return
                End If
                SetStartNode(e.StartNode, e.StartNodeSiblings)
            End If
            Walk(GetNodesInOrder.IndexOf(_startNode))
        End Sub

        ''' <summary>
        ''' Resumes the walk after the given node (an IOutlineNode).
        ''' </summary>
        Public Overridable Sub Execute(ByVal args As Object) Implements Renvetro.Views.ICommand.Execute
            Dim node As IOutlineNode = TryCast(args, IOutlineNode)
            If node Is Nothing OrElse _startNode Is Nothing Then
                Me.Execute()
                Return
            End If
            Walk(GetNodesInOrder.IndexOf(node) + 1)
        End Sub

        ''' <summary>
        ''' Brings the node up in the host. A handler that does not cancel gives the editor view
        ''' showing it, which becomes View.
        ''' </summary>
        Public Overridable Sub ProcessNode(ByVal node As IOutlineNode)
            Dim e As New VisitorNavigateEventArgs(node)
            RaiseEvent VisitorNavigate(Me, e)
            If e.Cancel Then
                Me.Handled = True
            ElseIf e.EditorView IsNot Nothing Then
                Me.View = e.EditorView
            End If
        End Sub

        ''' <summary>
        ''' Drops the start node and the walk state.
        ''' </summary>
        Public Overridable Sub [Clear]() Implements IClearable.Clear
            SetStartNode(Nothing, Nothing)
            _handled = False
            _finished = False
            _planItem = Nothing
        End Sub

        Public Overridable Function Enabled() As Boolean Implements Renvetro.Views.ICommand.Enabled
            Return True
        End Function

        Public Overridable Function Enabled(ByVal args As Object) As Boolean Implements Renvetro.Views.ICommand.Enabled
            Return True
        End Function

        Public Overridable Function State() As Boolean Implements Renvetro.Views.ICommand.State
            Return False
        End Function

        Public Overridable Function Value() As Object Implements Renvetro.Views.ICommand.Value
            Return Nothing
        End Function

        ''' <summary>
        ''' The text range of the browser's current selection, Nothing when the browser shows no
        ''' document.
        ''' </summary>
        Public Shared Function GetSelectedRange(ByVal webBrowser As WebBrowser) As Object
            If webBrowser Is Nothing OrElse webBrowser.Document Is Nothing Then
                Return Nothing
            End If
            Dim document As Object = webBrowser.Document.DomDocument
            Return document.selection.createRange()
        End Function

        ''' <summary>
        ''' Processes the nodes from index on until one is handled; reaching the end finishes.
        ''' Progress is reported in percent of the walked outline.
        ''' </summary>
        Private Sub Walk(ByVal fromIndex As Integer)
            Dim nodes As List(Of IOutlineNode) = GetNodesInOrder()
            Me.Handled = False
            For index As Integer = Math.Max(fromIndex, 0) To nodes.Count - 1
                ProcessNode(nodes(index))
                RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(CInt(100 * (index + 1) / nodes.Count), nodes(index)))
                If Me.Handled Then
                    RaiseEvent AfterExecute(Me)
                    Return
                End If
            Next
            Me.Finished = True
            RaiseEvent AfterExecute(Me)
        End Sub

        Private Function GetNodesInOrder() As List(Of IOutlineNode)
            Dim nodes As New List(Of IOutlineNode)
            If _startNode Is Nothing Then Return nodes
            Dim outline As IOutlineNodeCollection = _startNodeSiblings
            If outline Is Nothing Then
                outline = _startNode.RootOutline
            End If
            If outline Is Nothing Then
                AddInOrder(nodes, _startNode)
            Else
                For Each node As IOutlineNode In outline
                    AddInOrder(nodes, node)
                Next
            End If
            Return nodes
        End Function

        Private Shared Sub AddInOrder(ByVal nodes As List(Of IOutlineNode), ByVal node As IOutlineNode)
            nodes.Add(node)
            If node.Nodes IsNot Nothing Then
                For Each child As IOutlineNode In node.Nodes
                    AddInOrder(nodes, child)
                Next
            End If
        End Sub

#End Region

    End Class

End Namespace
