' Adapts a Windows Forms tree node into an outline node that mirrors a RelationNode. Structural
' edits made through the ISetRelation members go to the held relation node, not to the visible
' tree children. Data lookups try a cached item before asking the relation node. Children are
' exposed through a collection built by reflection around the base TreeNode collection, and Accept
' walks this node and that collection depth-first for a visitor. NotifyFactChanged rebuilds the
' displayed text from the outline number and the fact text, and Serialize copies the node's state
' into an OutlineNode and lets it write the output.
Imports System.Xml.Serialization
Imports Renvetro.Expert

Imports Renvetro.Fact

Public Class OutlineTreeNode
    Inherits System.Windows.Forms.TreeNode
    Implements IOutlineNode
    Implements IInvocationID

    ''' <summary>
    ''' When set, GetDataItem returns this item and does not consult the relation node.
    ''' </summary>
    Public CachedDataItem As IDataItem
    ''' <summary>
    ''' Held as Object because the concrete generic collection type is only chosen at run time; the
    ''' Nodes getter builds it on first read.
    ''' </summary>
    Private _nodes As Object
    ''' <summary>
    ''' Only stored for a node without an outline parent; a child reads the root from its parent
    ''' instead.
    ''' </summary>
    Private _rootOutline As IOutlineNodeCollection = Nothing
    Private _dataItemType As Type
    Private _dataGroup As DataGroupEnum
    Private _relationNode As RelationNode
    ''' <summary>
    ''' Title text without the outline number prefix; NotifyFactChanged compares against this, not
    ''' against the displayed Title.
    ''' </summary>
    Private _cleanTitle As String
    Private _outlineNumber As String

    Public Overridable Property DataGroup() As DataGroupEnum Implements IOutlineNode.DataGroup
        Get
            Return _dataGroup
        End Get
        Set(ByVal Value As DataGroupEnum)
            _dataGroup = Value
        End Set
    End Property

    Public Overridable Property DataItemType() As Type Implements IOutlineNode.DataItemType
        Get
            Return _dataItemType
        End Get
        Set(ByVal Value As Type)
            _dataItemType = Value
        End Set
    End Property

    Public Overridable Function GetDataItem() As IDataItem Implements IOutlineNode.GetDataItem
        ' Without a cached item, _relationNode must already be set, because it is read here
        ' without a check.
        If Not Me.CachedDataItem Is Nothing Then Return Me.CachedDataItem
        Return _relationNode.GetDataItem()
    End Function

    Public Overridable Property ID() As String Implements IOutlineNode.ID, IInvocationID.ID
        Get
            ' The ID is stored in the TreeNode's Name, so changing the ID also changes the key the
            ' tree uses to find this node.
            Return Name
        End Get
        Set(ByVal Value As String)
            Name = Value
        End Set
    End Property

    Public Overridable Property Nodes() As IOutlineNodeCollection Implements IOutlineNode.Nodes
        Get
            If _nodes Is Nothing Then
                ' Type.GetType without an assembly name only searches the executing assembly and
                ' mscorlib, so the generic collection type must live in this assembly.
                Dim dynamicType As Type = Type.GetType("Renvetro.Data.OutlineTreeNodeCollection`1")
                Dim typeList(0) As Type
                ' The collection is closed over the runtime type of this node, so a subclass gets
                ' a collection typed to itself.
                typeList(0) = Me.GetType()
                Dim constructorArgs(0) As Object
                ' The wrapper is built around MyBase.Nodes, so nodes added through it become real
                ' children in the tree; it is created once and reused on later reads.
                constructorArgs(0) = MyBase.Nodes
                _nodes = Activator.CreateInstance(dynamicType.MakeGenericType(typeList), constructorArgs)
            End If

            Return CType(_nodes, IOutlineNodeCollection)
        End Get
        Set(ByVal Value As IOutlineNodeCollection)
            ' The child collection cannot be replaced; callers change its contents instead.
            Throw New InvalidOperationException("Not implemented")
        End Set
    End Property

    Public Property RelationNode() As RelationNode Implements IOutlineNode.RelationNode
        Get
            Return _relationNode
        End Get
        Set(ByVal Value As RelationNode)
            _relationNode = Value
        End Set
    End Property

    ''' <summary>
    ''' Shadows TreeNode.Tag to satisfy the interface, but stores the value in the base Tag, so both
    ''' views see the same object.
    ''' </summary>
    Public Overridable Shadows Property Tag() As Object Implements IOutlineNode.Tag

        Get
            Return MyBase.Tag
        End Get
        Set(ByVal Value As Object)
            MyBase.Tag = Value
        End Set

    End Property

    Public Overridable Property Title() As String Implements IOutlineNode.Title
        Get
            ' Title is the tree node's displayed text and may carry the outline number prefix;
            ' CleanTitle holds the text without it.
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
        End Set
    End Property

    Private Function GetRelationNode(ByVal outlineNode As IOutlineNode) As RelationNode
        ' Uses the node's own relation node when it has one; otherwise it builds a detached one
        ' from its ID and its group's ID, which requires DataGroup to be set.
        If Not outlineNode.RelationNode Is Nothing Then Return outlineNode.RelationNode
        Return New RelationNode(outlineNode.ID, outlineNode.DataGroup.ID)
    End Function

    Private Sub AppendChild(ByVal newChild As IOutlineNode, ByVal removePreviousRelation As Boolean) Implements ISetRelation(Of IOutlineNode).AppendChild
        ' These relation edits change only the relation tree under _relationNode, never the
        ' visible TreeNode children, and they need _relationNode to be set.
        Me._relationNode.AppendChild(GetRelationNode(newChild), removePreviousRelation)
    End Sub

    Private Sub InsertAfter(ByVal newNode As IOutlineNode, ByVal removePreviousRelation As Boolean) Implements ISetRelation(Of IOutlineNode).InsertAfter
        Me._relationNode.InsertAfter(GetRelationNode(newNode), removePreviousRelation)
    End Sub

    Private Sub InsertBefore(ByVal newNode As IOutlineNode, ByVal removePreviousRelation As Boolean) Implements ISetRelation(Of IOutlineNode).InsertBefore
        Me._relationNode.InsertBefore(GetRelationNode(newNode), removePreviousRelation)
    End Sub

    Private Sub Remove() Implements ISetRelation(Of IOutlineNode).Remove
        Me._relationNode.Remove()
    End Sub

    Private Sub RemoveAllChildren() Implements ISetRelation(Of IOutlineNode).RemoveAllChildren
        Me._relationNode.RemoveAllChildren()
    End Sub

    Private Sub RemoveChild(ByVal childID As String, ByVal childGroupID As String) Implements ISetRelation(Of IOutlineNode).RemoveChild
        Me._relationNode.RemoveChild(childID, childGroupID)
    End Sub

    Private Sub RemoveChild(ByVal child As IOutlineNode) Implements ISetRelation(Of IOutlineNode).RemoveChild
        Me._relationNode.RemoveChild(GetRelationNode(child))
    End Sub

    Public Sub NotifyFactChanged(ByVal sender As Object, ByVal e As Renvetro.Fact.FactChangedEventArgs) Implements Renvetro.Fact.IFactChanged.NotifyFactChanged
        ' Facts whose item ID differs from this node's ID are ignored, so many nodes can listen to
        ' the same change source.
        If e.Item.ID <> Me.ID Then Return

        Dim Fact As String = e.Item.ToString()
        ' The title is only rewritten when the fact text changed. For example, with OutlineNumber
        ' "2.1" and fact text "Budget", Title becomes "2.1 Budget" while CleanTitle is "Budget".
        If Me.CleanTitle <> Fact Then
            Try
                Me.CleanTitle = Fact
                If Not Me.OutlineNumber Is Nothing AndAlso Not Me.OutlineNumber = "" Then
                    Me.Title = Me.OutlineNumber & " " & Fact
                Else
                    Me.Title = Fact
                End If
            Catch
            End Try
        End If
    End Sub

    Private _qualifierIDs As Generic.Dictionary(Of String, Renvetro.Fact.ParseLongID)
    Public Property FactIDs() As _
            System.Collections.Generic.Dictionary(Of String, Renvetro.Fact.ParseLongID) Implements _
            Renvetro.Fact.IInvocationID.FactIDs
        Get
            Return _qualifierIDs
        End Get
        Set(ByVal Value As System.Collections.Generic.Dictionary(Of String, Renvetro.Fact.ParseLongID))
            _qualifierIDs = Value
        End Set
    End Property

#Region "Events declarations"
    Public Event AfterRefresh As Renvetro.Fact.AfterRefreshHandler Implements Renvetro.Fact.IRefresh.AfterRefresh
    Public Event OnRefresh As Renvetro.Fact.OnRefreshHandler Implements Renvetro.Fact.IRefresh.OnRefresh
#End Region

#Region "Event Handlers "

    Public Sub AddHandlerForRefresh() Implements Renvetro.Fact.IRefresh.AddHandlerForRefresh

    End Sub

    Public Sub RemoveHandlerForRefresh() Implements Renvetro.Fact.IRefresh.RemoveHandlerForRefresh

    End Sub

#End Region

    Public Property Value() As Object Implements Renvetro.Fact.ISimpleFact.Value
        Get
            ' The fact value is the node itself; any assigned value is ignored.
            Return Me
        End Get
        Set(ByVal Value As Object)
        End Set
    End Property

    Public ReadOnly Property LongID() As String Implements IOutlineNode.LongID
        Get
            ' For example, group ID "tasks" and ID "7" give "tasks/7"; without a group the result
            ' is just "7".
            If Me.DataGroup Is Nothing Then
                Return Me.ID
            Else
                Return Me.DataGroup.ID & "/" & Me.ID
            End If
        End Get
    End Property

    '***************** Outline properties

    Private Property Parent() As IOutlineNode Implements IOutlineNode.Parent
        Get
            ' Only a tree parent that is itself an outline node counts. A node at the top level or
            ' under a plain TreeNode reports no parent and so acts as a root.
            If Not MyBase.Parent Is Nothing AndAlso TypeOf MyBase.Parent Is IOutlineNode Then
                Return CType(MyBase.Parent, IOutlineNode)
            End If
            Return Nothing
        End Get
        Set(ByVal Value As IOutlineNode)

        End Set
    End Property

    Private Property Checked() As Boolean Implements IOutlineNode.Checked
        Get
            Return MyBase.Checked
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Checked = Value
        End Set
    End Property

    ''' <summary>
    ''' Checks this node and then hands the rest of the subtree to the child collection's CheckAll.
    ''' </summary>
    Public Sub CheckAll() Implements IOutlineNode.CheckAll
        Me.Checked = True
        If Not Me.Nodes Is Nothing Then Me.Nodes.CheckAll()
    End Sub

    Private Sub UnCheckAll() Implements IOutlineNode.UnCheckAll
        Me.Checked = False

        If Not Me.Nodes Is Nothing Then Me.Nodes.UnCheckAll()
    End Sub

    Public Property RootOutline() As IOutlineNodeCollection Implements IOutlineNode.RootOutline
        Get
            ' Each node defers to its parent, so the value comes from the topmost outline node's
            ' _rootOutline.
            If Not Me.Parent Is Nothing Then
                Return Me.Parent.RootOutline
            End If

            Return _rootOutline
        End Get
        Set(ByVal Value As IOutlineNodeCollection)
            ' Setting the root on a child clears the child's own copy, because its getter reads
            ' the parent's value anyway.
            If Me.Parent Is Nothing Then
                _rootOutline = Value
            Else
                _rootOutline = Nothing
            End If
        End Set
    End Property


    Public Property CleanTitle() As String Implements IOutlineNode.CleanTitle
        Get
            Return _cleanTitle
        End Get
        Set(ByVal Value As String)
            _cleanTitle = Value
        End Set
    End Property

    Public Property OutlineNumber() As String Implements IOutlineNode.OutlineNumber
        Get
            Return _outlineNumber
        End Get
        Set(ByVal Value As String)
            _outlineNumber = Value
        End Set
    End Property

    Public Property IsQualified() As Boolean Implements IOutlineNode.IsQualified
        Get
            ' Always reports qualified; assignments are ignored.
            Return True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' The node is visited before its children, and PopSection follows them.
    ''' </summary>
    Public Sub Accept(ByVal visitor As IVisitor) Implements IOutlineNode.Accept
        visitor.Visit(Me)
        ' Children are only visited when there is at least one, but PopSection is still called for
        ' a leaf.
        If Not Me.Nodes Is Nothing AndAlso Me.Nodes.Count > 0 Then Me.Nodes.Accept(visitor)
        visitor.PopSection(Me)
    End Sub

    Private Function Serialize() As String Implements IOutlineNode.Serialize
        Dim stream As IO.Stream
        ' Writes into an in-memory buffer that grows past the initial 1024 bytes if needed.
        stream = New System.IO.MemoryStream(1024)
        Me.Serialize1(stream)
        stream.Flush()
        ' Rewinding is required; without it the reader would start at the end of the buffer and
        ' return an empty string.
        stream.Position = 0
        Dim reader As New System.IO.StreamReader(stream)
        Return reader.ReadToEnd()
    End Function

    Private Sub Serialize1(ByRef stream As System.IO.Stream) Implements IOutlineNode.Serialize
        ' Only the ID, titles, group, flags and children are copied; RelationNode, Tag and
        ' OutlineNumber are not part of the output.
        Dim OutlineNode As New OutlineNode()
        With OutlineNode
            .ID = Me.ID
            .Title = Me.Title
            .DataGroup = Me.DataGroup
            .IsQualified = Me.IsQualified
            .Checked = Me.Checked
            .CleanTitle = Me.CleanTitle
            If Not Me.Nodes Is Nothing AndAlso Me.Nodes.Count > 0 Then
                ' CObj makes this a late-bound call, resolved at run time on the concrete
                ' collection created in Nodes, which needs Option Strict Off.
                .Nodes = CObj(Me.Nodes).CopyAsOutlineNodeCollection()
            End If
        End With
        OutlineNode.Serialize(stream)
    End Sub

End Class
