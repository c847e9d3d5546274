' Models one node of an outline tree that reports its property changes and reacts to fact-change
' notifications by refreshing its title and re-evaluating its qualifier conditions, raising
' AfterRefresh when something visible changed. Structural edits such as append, insert and remove
' are passed to an underlying relation node, which must be assigned before those calls. Children
' live in a collection created on first access and typed to the node's runtime class. The root
' outline collection is stored only on a parentless node and is found from any descendant by
' following Parent links. The node can write itself to XML, skipping the members marked XmlIgnore.
#Region "Locations, References, Imports, and Options"

Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

Imports Renvetro.Expert
Imports Renvetro.Fact

#End Region

#Region "OutlineNode"

<CLSCompliant(True)> _
Partial Public Class OutlineNode
    Implements IOutlineNode, IOutlineNodeQualifiersCache, Renvetro.Fact.IInvocationID, Renvetro.Fact.IFact, INotifyPropertyChanged

#Region "Initialization"

    ''' <summary>
    ''' The parameterless constructor lets XmlSerializer create instances; a node built this way has
    ''' no action service handler, so NotifyFactChanged will not evaluate its qualifiers.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The handler stored here is what Qualifiers.Evaluate receives in NotifyFactChanged.
    ''' </summary>
    Public Sub New(actionServiceHandler As ActionServiceHandler)
        Me.ActionServiceHandler = actionServiceHandler
    End Sub

#End Region

#Region "Events"

#Region "INotifyPropertyChanged"

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) _
        Implements INotifyPropertyChanged.PropertyChanged

    Public Event AfterRefresh(ByVal sender As Object) _
        Implements Renvetro.Fact.IFact.AfterRefresh

    Public Event OnRefresh As Renvetro.Fact.OnRefreshHandler _
        Implements Renvetro.Fact.IFact.OnRefresh

#End Region

#End Region

#Region "Fields"

    Private _id As String
    Private _title As String
    Private _tag As Object

    ''' <summary>
    ''' Held as Object because the closed generic collection type is only chosen at runtime in
    ''' IOutlineNode_Nodes.
    ''' </summary>
    Private _nodes As Object
    Private _dataItemType As System.Type
    Private _dataGroup As DataGroupEnum
    Private _relationNode As Renvetro.Data.RelationNode
    ''' <summary>
    ''' Starts True, so a node counts as qualified until its conditions are first evaluated.
    ''' </summary>
    Private _isQualified As Boolean = True

    Private _qualifiers As ConditionCollection
    Private _actionServiceHandler As ActionServiceHandler
    Private _qualifierIDs As Dictionary(Of String, Renvetro.Fact.ParseLongID)

    Private _parent As OutlineNode

    Private _checked As Boolean

#End Region

#Region "Properties"

    Public Overridable Property ID As String Implements IOutlineNode.ID, Renvetro.Fact.IInvocationID.ID
        Set(value As String)
            _id = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ID"))
        End Set
        Get
            Return _id
        End Get
    End Property

    Public Overridable Property Title As String Implements IOutlineNode.Title
        Set(value As String)
            _title = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Title"))
        End Set
        Get
            Return _title
        End Get
    End Property

    ''' <summary>
    ''' GetDataItem and DataItemType both read this cache first.
    ''' </summary>
    <XmlIgnore()> _
    Public Property CachedDataItem As IDataItem Implements IOutlineNodeQualifiersCache.CachedDataItem

    Public Overridable Property Tag As Object Implements IOutlineNode.Tag
        Set(value As Object)
            _tag = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Tag"))
        End Set
        Get
            Return _tag
        End Get
    End Property

    Private Property IOutlineNode_Nodes As IOutlineNodeCollection Implements IOutlineNode.Nodes
        Get
            ' In a single-line If, both colon-separated statements belong to Then, so the
            ' collection is built only once. It is closed over Me.GetType, so a derived node gets
            ' a collection of its own type rather than of OutlineNode.
            If _nodes Is Nothing Then Dim type As System.Type = System.Type.GetType("Renvetro.Data.OutlineNodeCollection`1").MakeGenericType(Me.GetType) : _nodes = Activator.CreateInstance(type)
            Return _nodes
        End Get
        Set(value As IOutlineNodeCollection)
            _nodes = value
        End Set
    End Property

    Public Overridable Property DataGroup As DataGroupEnum Implements IOutlineNode.DataGroup
        Set(value As DataGroupEnum)
            _dataGroup = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DataGroup"))
        End Set
        Get
            Return _dataGroup
        End Get
    End Property

    <XmlIgnore()> _
    Public Overridable Property DataItemType As System.Type Implements IOutlineNode.DataItemType
        Set(value As System.Type)
            _dataItemType = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DataItemType"))
        End Set
        Get
            ' The type is taken from the cached item on the first read and then kept, so a later
            ' change to CachedDataItem does not change it.
            If _dataItemType Is Nothing AndAlso CachedDataItem IsNot Nothing Then _dataItemType = CachedDataItem.GetType()
            Return _dataItemType
        End Get
    End Property

    Public Overridable Function GetDataItem() As IDataItem Implements IOutlineNode.GetDataItem
        If CachedDataItem IsNot Nothing Then Return CachedDataItem
        ' Without a cached item this needs RelationNode to be set.
        Return _relationNode.GetDataItem
    End Function

    Friend Property RelationNode As Renvetro.Data.RelationNode Implements IOutlineNode.RelationNode
        Get
            Return _relationNode
        End Get
        Set(value As Renvetro.Data.RelationNode)
            _relationNode = value
        End Set
    End Property

    ''' <summary>
    ''' Reuses the child's own relation node when it has one; otherwise it builds a fresh one from
    ''' the child's ID and group ID, which is used for this call only and not stored on the child.
    ''' </summary>
    Private Function GetRelationNode(node As IOutlineNode) As Renvetro.Data.RelationNode
        If node.RelationNode IsNot Nothing Then
            Return node.RelationNode
        Else
            Return New Renvetro.Data.RelationNode(node.ID, node.DataGroup.ID)
        End If
    End Function

    Public Sub AppendChild(ByVal newChild As IOutlineNode, ByVal removePreviousRelation As Boolean) Implements IOutlineNode.AppendChild
        ' The insert and remove methods below all act only on the relation node, not on the Nodes
        ' collection, so _relationNode must be assigned first.
        Me._relationNode.AppendChild(GetRelationNode(newChild), removePreviousRelation)
    End Sub

    Public Sub InsertAfter(ByVal newNode As IOutlineNode, ByVal removePreviousRelation As Boolean) Implements IOutlineNode.InsertAfter
        Me._relationNode.InsertAfter(GetRelationNode(newNode), removePreviousRelation)
    End Sub

    Public Sub InsertBefore(ByVal newNode As IOutlineNode, ByVal removePreviousRelation As Boolean) Implements IOutlineNode.InsertBefore
        Me._relationNode.InsertBefore(GetRelationNode(newNode), removePreviousRelation)
    End Sub

    Public Sub Remove() Implements IOutlineNode.Remove
        Me._relationNode.Remove()
    End Sub

    Public Sub RemoveAllChildren() Implements IOutlineNode.RemoveAllChildren
        Me._relationNode.RemoveAllChildren()
    End Sub

    Public Sub RemoveChild(ByVal childID As String, ByVal childGroupID As String) Implements IOutlineNode.RemoveChild
        Me._relationNode.RemoveChild(childID, childGroupID)
    End Sub

    Public Sub RemoveChild(ByVal child As IOutlineNode) Implements IOutlineNode.RemoveChild
        Me._relationNode.RemoveChild(Me.GetRelationNode(child))
    End Sub

#End Region

#Region "Methods"

    Public Sub NotifyFactChanged(sender As Object, e As Renvetro.Fact.FactChangedEventArgs) _
        Implements Renvetro.Fact.IFact.NotifyFactChanged
        ' Events without an item are ignored outright.
        If e.Item Is Nothing Then Exit Sub
        Dim wasQualified As Boolean = Me.IsQualified
        Dim oldTitle As String = Me.Title
        Dim notify As Boolean = False

        ' A fact is this node's own only when both its ID and its group ID match; the same ID in
        ' another group falls through to the qualifier check below.
        If e.Item.ID = _id AndAlso Me.DataGroup.ID = e.GroupID Then

            ' Compares against CleanTitle rather than Title. For example, if CleanTitle is "Intro"
            ' and the item text is "Introduction", both become "Introduction" and a refresh is
            ' flagged; the same text again flags nothing.
            If Me.CleanTitle <> e.Item.ToString Then
                Me.Title = e.Item.ToString
                Me.CleanTitle = Me.Title
                notify = True
            End If

            ' Qualification is re-evaluated only when both a handler and conditions exist;
            ' otherwise IsQualified keeps its last value.
            If ActionServiceHandler IsNot Nothing AndAlso Qualifiers IsNot Nothing Then
                Dim qualified As Boolean = Me.Qualifiers.Evaluate(Me.ActionServiceHandler)
                If Me.IsQualified <> qualified Then
                    Me.IsQualified = qualified
                    notify = True
                End If
            End If

            ' Nodes whose data item type is named SectionItem are always refreshed when their own
            ' fact changes, even if title and qualification stayed the same.
            If DataItemType.Name = "SectionItem" Then
                notify = True
            End If

        ElseIf (Qualifiers IsNot Nothing AndAlso FactIDs.ContainsKey(e.Item.ID) AndAlso ActionServiceHandler IsNot Nothing) Then
            ' Reached when the changed fact is one the qualifiers depend on, found by key in
            ' FactIDs.
            Dim qualified As Boolean = Me.Qualifiers.Evaluate(Me.ActionServiceHandler)
            If Me.IsQualified <> qualified Then
                Me.IsQualified = qualified
                notify = True
            End If
        End If

        ' At most one AfterRefresh is raised, even when both title and qualification changed.
        If notify Then RaiseEvent AfterRefresh(Me)

    End Sub

    Public Sub OnAfterRefresh(ByVal sender As Object)

        ' The incoming sender is dropped; listeners always receive this node as sender.
        RaiseEvent AfterRefresh(Me)

    End Sub

    Public Property IsQualified As Boolean Implements IOutlineNode.IsQualified
        Set(value As Boolean)
            _isQualified = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsQualified"))
        End Set
        Get
            Return _isQualified
        End Get
    End Property

    <XmlIgnore()> _
    Public Property ActionServiceHandler As Expert.ActionServiceHandler
        Set(value As Expert.ActionServiceHandler)
            _actionServiceHandler = value
        End Set
        Get
            Return _actionServiceHandler
        End Get
    End Property

    <XmlIgnore()> _
    Public Property FactIDs As Dictionary(Of String, ParseLongID) _
        Implements IOutlineNodeQualifiersCache.FactIDs, Renvetro.Fact.IInvocationID.FactIDs

        Set(value As Dictionary(Of String, ParseLongID))
            _qualifierIDs = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("QualifierIDs"))
        End Set
        Get
            Return _qualifierIDs
        End Get
    End Property

    Public Property Qualifiers As ConditionCollection Implements IOutlineNodeQualifiersCache.Qualifiers

        Set(value As ConditionCollection)
            _qualifiers = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Qualifiers"))
        End Set

        Get
            Return _qualifiers
        End Get

    End Property

    ''' <summary>
    ''' Both refresh handler hooks are empty, so subscribing and unsubscribing have no effect here.
    ''' </summary>
    Public Sub AddHandlerForRefresh() Implements Renvetro.Fact.IFact.AddHandlerForRefresh
    End Sub

    Public Sub RemoveHandlerForRefresh() Implements Renvetro.Fact.IFact.RemoveHandlerForRefresh
    End Sub

    <XmlIgnore()> _
    Public Property Value As Object Implements Renvetro.Fact.ISimpleFact.Value
        Set(value As Object)
            'The value is just the outline node
        End Set
        Get
            ' The node is its own fact value, and assignments are ignored.
            Return Me
        End Get
    End Property

    Public ReadOnly Property LongID As String Implements IOutlineNode.LongID
        Get
            If Me.DataGroup IsNot Nothing Then
                ' For example, group "G1" and ID "5" give "G1/5"; with no group the bare ID is
                ' returned.
                Return Me.DataGroup.ID & "/" & Me.ID
            Else
                Return ID
            End If
        End Get
    End Property

    <XmlIgnore()> _
    Public Property Parent As IOutlineNode Implements IOutlineNode.Parent
        Set(value As IOutlineNode)
            _parent = value
        End Set
        Get
            Return _parent
        End Get
    End Property

    Public Property Checked As Boolean Implements IOutlineNode.Checked
        Set(value As Boolean)
            _checked = value
        End Set
        Get
            Return _checked
        End Get
    End Property

    Public Sub CheckAll() Implements IOutlineNode.CheckAll
        Me.Checked = True
        ' The Nodes getter creates an empty collection when none exists, so checking a leaf also
        ' gives it an empty child collection before the cascade.
        If CType(Me, IOutlineNode).Nodes IsNot Nothing Then CType(Me, IOutlineNode).Nodes.CheckAll()
    End Sub

    Public Sub UnCheckAll() Implements IOutlineNode.UnCheckAll
        Me.Checked = False
        If CType(Me, IOutlineNode).Nodes IsNot Nothing Then CType(Me, IOutlineNode).Nodes.UnCheckAll()
    End Sub

    Private _rootOutline As IOutlineNodeCollection = Nothing

    <XmlIgnore()> _
    Public Property RootOutline As IOutlineNodeCollection Implements IOutlineNode.RootOutline
        Set(value As IOutlineNodeCollection)
            ' Only a parentless node keeps its own reference; setting it on a child clears the
            ' local copy, since a child always reports its ancestor's value.
            If Me.Parent Is Nothing Then
                _rootOutline = value
            Else
                _rootOutline = Nothing
            End If
        End Set
        Get
            If Me.Parent IsNot Nothing Then
                ' Follows Parent links up to the root on each read.
                Return Me.Parent.RootOutline
            Else
                Return _rootOutline
            End If
        End Get
    End Property

    Private _cleanTitle As String

    Public Property CleanTitle As String Implements IOutlineNode.CleanTitle
        Set(value As String)
            _cleanTitle = value
        End Set
        Get
            Return _cleanTitle
        End Get
    End Property

    Private _outlineNumber As String

    Public Property OutlineNumber As String Implements IOutlineNode.OutlineNumber
        Set(value As String)
            _outlineNumber = value
        End Set
        Get
            Return _outlineNumber
        End Get
    End Property

#End Region

#Region "Example"

    ''' <summary>
    ''' Wraps this node as the single item of a new collection.
    ''' </summary>
    Public Function CreateoutlineNodeCollection() As OutlineNodeCollection(Of OutlineNode)

        Dim collection As New OutlineNodeCollection(Of OutlineNode)

        collection.Add(Me)

        Return collection

    End Function

    Public Function Serialize() As String Implements IOutlineNode.Serialize

        ' Writes to a memory buffer, rewinds it to the start and reads it back as text, giving the
        ' XML as a string.
        Dim s As Stream = New MemoryStream(1024)
        Serialize(s)
        s.Flush()
        s.Position = 0
        Dim sr As New StreamReader(s)
        ' Assigning to the function name sets its return value.
        Serialize = sr.ReadToEnd

    End Function


    Public Sub Serialize(ByRef stream As Stream) Implements IOutlineNode.Serialize

        Dim ser As XmlSerializer = New XmlSerializer(Me.GetType)
        Dim xs As XmlSerializerNamespaces = New XmlSerializerNamespaces
        ' Registering an empty prefix and namespace stops the serializer from adding its default
        ' xsi and xsd namespace declarations to the root element.
        xs.Add("", "")

        ser.Serialize(stream, Me, xs)

    End Sub

#End Region

#Region "Deprecated"

    Public Overridable Property Nodes As OutlineNodeCollection(Of OutlineNode)
        Set(value As OutlineNodeCollection(Of OutlineNode))
            ' Shares storage with IOutlineNode.Nodes, so both views see the same lazily created
            ' collection.
            CType(Me, IOutlineNode).Nodes = value
        End Set
        Get
            Return CType(CType(Me, IOutlineNode).Nodes, OutlineNodeCollection(Of OutlineNode))
        End Get
    End Property

#End Region

End Class

#End Region
