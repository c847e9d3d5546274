' Builds an outline node collection from either a relation-node collection or a data-item
' collection, and rebuilds it when facts change. Assigning RelationNodes or DataItems selects
' which private build routine the BuildOutline delegate points to, so the source assigned last
' wins. CreateNodeCollection runs that build, subscribes the outline collection to the data items'
' FactChanged event and returns the collection. Refresh and NotifyFactChanged clear the collection
' and rebuild it through the same delegate, raising OutlineFactoryEvent before and after each
' build. The tree-view subclass wraps a Windows Forms TreeNodeCollection and keeps each node's
' expanded state across rebuilds.
Imports System.Windows.Forms

Imports Renvetro.Fact

Partial Public MustInherit Class OutlineFactoryBase(Of T As IOutlineNode)
    Implements IOutlineFactory, IDisposable
    ''' <summary>
    ''' Parameterless signature shared by both build routines, so Refresh and CreateNodeCollection
    ''' can run whichever one is selected without knowing the data source.
    ''' </summary>
    Private Delegate Sub BuildOutlineDelegate()
    ''' <summary>
    ''' Dieser Klasse ist die typisierte Abstraktion eines OutlineFactory.
    ''' Die Klasse ist Abstract, es können also keine Instanzen dieser Klasse angelegt werden.
    ''' 
    ''' Anwendung:
    ''' 
    ''' Leiten sie Klasseen von dieser Klasse ab, implementieren Sie die abstrakten Funktionen und
    ''' fügen Sie über den Konstruktor oder über die Eigenschaften Daten oder Relationnodes ein.
    ''' </summary>
    ''' <remarks>
    ''' den Relationnodes oder den Datenitems kann auch ein QualifierfactSproxy hinzugefügt werden.
    ''' 
    ''' FactRef: Data\Factories\OutlineFactory
    ''' </remarks>

    Public Event OutlineFactoryEvent As IOutlineFactory.OutlineFactoryEventHandler Implements IOutlineFactory.OutlineFactoryEvent
    ''' <summary>
    ''' Stays Nothing until RelationNodes or DataItems is assigned. The parameterless constructor
    ''' leaves it unset, so one of those properties must be set before CreateNodeCollection or
    ''' Refresh is called.
    ''' </summary>
    Private BuildOutline As BuildOutlineDelegate
    Private _contentModel As ContentModel
    Private _relationNodes As IRelationNodeCollection
    Private _outlineNodes As IOutlineNodeCollection
    Private _actionServiceHandler As Renvetro.Expert.ActionServiceHandler
    ''' <summary>
    ''' Qualifier use and qualifier caching start switched on, while outline numbering below starts
    ''' switched off.
    ''' </summary>
    Private _useQualifiers As Boolean = True
    Private _useQualifiersCache As Boolean = True
    Private _subscribedQualifierFacts As DataItemCollection(Of DataItem)
    Private _useOutlineNumbering As Boolean = False
    Private _dataItemCollection As IDataItemCollection
    Private _id As String

#Region " MEF "
    Public MustOverride Sub RefreshOptimized() Implements IOutlineFactory.RefreshOptimized
    Public MustOverride Sub RefreshOptimized(ByVal node As IOutlineNode) Implements IOutlineFactory.RefreshOptimized
#End Region

    ''' <summary>
    ''' Assigning through the RelationNodes property, not the field, is what points BuildOutline at
    ''' the relation-node build.
    ''' </summary>
    Public Sub New(ByVal contentModel As ContentModel, ByVal relationNodes As IRelationNodeCollection, ByVal qualifierFacts As IDataItemCollection)
        MyBase.New()
        Me.ContentModel = contentModel
        Me.RelationNodes = relationNodes
        InitializeSubscribedQualifierFacts(qualifierFacts)

    End Sub

    ''' <summary>
    ''' Assigning through the DataItems property selects the data-item build.
    ''' </summary>
    Public Sub New(ByVal contentmodel As ContentModel, ByVal dataItems As IDataItemCollection, ByVal qualifierFacts As IDataItemCollection)
        MyBase.New()
        Me.ContentModel = contentmodel
        Me.DataItems = dataItems
        InitializeSubscribedQualifierFacts(qualifierFacts)

    End Sub

    ''' <summary>
    ''' Leaves BuildOutline, the content model and the outline collection unset. The caller must
    ''' assign a source property and OutlineNodes before building.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Friend Sub InitializeQualifierFactHandlers()

    End Sub

    Friend Sub InitializeDataItemCollectionHandlers()

        ' Removing the handler before adding it keeps exactly one subscription, even though
        ' CreateNodeCollection runs this on every call. The AddressOf delegates compare equal by
        ' target and method, so the removal matches the earlier add.
        If Not Me._dataItemCollection Is Nothing Then
            If Not Me._outlineNodes Is Nothing Then
                RemoveHandler _dataItemCollection.FactChanged, AddressOf Me._outlineNodes.NotifyFactChanged
                AddHandler _dataItemCollection.FactChanged, AddressOf Me._outlineNodes.NotifyFactChanged
            End If
        End If
    End Sub

    ''' <summary>
    ''' Order matters here: the build must fill the outline collection before handlers are attached
    ''' to it. If BuildOutline was never assigned, the call fails with a NullReferenceException.
    ''' </summary>
    Public Overridable Function CreateNodeCollection() As IOutlineNodeCollection Implements IOutlineFactory.CreateNodeCollection
        Call BuildOutline()
        Call InitializeQualifierFactHandlers()
        Call InitializeDataItemCollectionHandlers()
        Return Me._outlineNodes
    End Function

    Public Property ActionServicehandler() As Renvetro.Expert.ActionServiceHandler
        Get
            ' Resolved lazily from the content model's expert model and cached on first success.
            ' It stays Nothing while no content model or expert model is available, and it is
            ' retried on the next read.
            If Me._actionServiceHandler Is Nothing Then
                If Not Me._contentModel Is Nothing Then
                    If Not Me._contentModel.ExpertModel() Is Nothing Then
                        If Not Me._contentModel Is Nothing Then
                            Me._actionServiceHandler = Me._contentModel.ExpertModel.actionServicehandler
                        End If
                    End If
                End If
            End If
            Return Me._actionServiceHandler
        End Get
        Set(ByVal Value As Renvetro.Expert.ActionServiceHandler)
            Me._actionServiceHandler = Value
        End Set
    End Property

    Private Sub BuildOutlineFromDataItemCollection()

        ' Subscribers receive BeforeBuildOutline before any nodes are touched and
        ' AfterBuildOutline once the collection is filled. Neither event is checked for Cancel
        ' here.
        Dim e As New OutlineFactoryEventArgs(OutlineFactoryAction.BeforeBuildOutline)

        Me.OnOutlineFactoryEvent(Me, e)

        ' Handlers are detached from the current nodes before the build so they are not left
        ' attached to nodes being rebuilt.
        Call RemoveItemChangedHandlers(Me.OutlineNodes)
        BuildOutlineFromDataItemCollectionSub(Me.OutlineNodes, Me.DataItems)
        If Me.OutlineNodes.IsSortedByTitle Then
            Me.OutlineNodes.IsSortedByTitle = True
        End If
        e = New OutlineFactoryEventArgs(OutlineFactoryAction.AfterBuildOutline)

        Me.OnOutlineFactoryEvent(Me, e)

    End Sub

    Private Sub BuildOutlineFromRelationNodes()
        Dim e As New OutlineFactoryEventArgs(OutlineFactoryAction.BeforeBuildOutline)

        Me.OnOutlineFactoryEvent(Me, e)
        Call RemoveItemChangedHandlers(Me.OutlineNodes)
        ' False is passed here, while Dispose passes True for the same removal.
        Call RemoveRelationNodeHandlers(Me.RelationNodes, Me.OutlineNodes, False)

        ' The outline collection is passed both as the root and as the current parent. The
        ' trailing Nothing marks the top level of the recursion.
        Call BuildOutlineFromRelationNodesSub(Me.OutlineNodes, Me.OutlineNodes, Me.RelationNodes, Nothing)
        e = New OutlineFactoryEventArgs(OutlineFactoryAction.AfterBuildOutline)

        Me.OnOutlineFactoryEvent(Me, e)

    End Sub

    ''' <summary>
    ''' contentModel ist das Inhaltsmodell der Outline.
    ''' </summary>
    ''' <remarks>contentModel wird von den Konstruktoren mit Parametern initialisiert.</remarks>
    Friend Property ContentModel() As ContentModel
        Get
            Return Me._contentModel
        End Get
        Set(ByVal Value As ContentModel)
            Me._contentModel = Value
        End Set
    End Property

    Friend Property RelationNodes() As IRelationNodeCollection
        Get
            Return Me._relationNodes
        End Get
        Set(ByVal Value As IRelationNodeCollection)
            ' Assigning relation nodes switches the build to the relation-node routine, replacing
            ' any data-item routine chosen earlier.
            BuildOutline = AddressOf BuildOutlineFromRelationNodes
            Me._relationNodes = Value
        End Set
    End Property

    Friend Property OutlineNodes() As IOutlineNodeCollection
        Get
            Return Me._outlineNodes
        End Get
        Set(ByVal Value As IOutlineNodeCollection)
            Me._outlineNodes = Value
            ' Links the collection back to this factory. Assigning Nothing throws here, so
            ' OutlineNodes must be non-null.
            Me._outlineNodes.Factory = Me
        End Set
    End Property

    Public Property DataItems() As IDataItemCollection
        Get
            Return Me._dataItemCollection
        End Get
        Set(ByVal Value As IDataItemCollection)
            ' Assigning data items switches the build to the data-item routine, replacing any
            ' relation-node routine chosen earlier.
            BuildOutline = AddressOf BuildOutlineFromDataItemCollection
            Me._dataItemCollection = Value
        End Set
    End Property

    ''' <summary>
    ''' AutoRefresh(): Fact.FactChanged-Events lösen einen Refresh()-Aufruf aus, sofern
    ''' UseAutoRefresh der _outlineNodes gesetzt ist und das BeforeAutoRefresh-Ereignis nicht abgebrochen wird.
    ''' </summary>
    Public Overridable Sub NotifyFactChanged(ByVal sender As Object, ByVal e As Renvetro.Fact.FactChangedEventArgs)
        ' Events without an item are ignored. _outlineNodes must already be set, since
        ' UseAutoRefresh is read from it.
        If Not e.Item Is Nothing Then
            If Me._outlineNodes.UseAutoRefresh Then
                Dim ev As New OutlineFactoryEventArgs(OutlineFactoryAction.BeforeAutoRefresh)
                OnOutlineFactoryEvent(Me, ev)
                ' A BeforeAutoRefresh subscriber can set Cancel to True to stop this rebuild.
                If Not ev.Cancel Then
                    Call Me.Refresh()
                End If
            End If
        End If
    End Sub

    Public Overridable Sub Refresh() Implements IOutlineFactory.Refresh
        ' Handlers come off before Clear so the removal can still reach the old nodes. The rebuild
        ' then refills the emptied collection.
        Call RemoveItemChangedHandlers(Me._outlineNodes)
        Me._outlineNodes.Clear()
        BuildOutline()
    End Sub

    Public Property UseQualifiers() As Boolean Implements IOutlineFactory.UseQualifiers
        Get
            Return Me._useQualifiers
        End Get
        Set(ByVal Value As Boolean)
            Me._useQualifiers = Value
        End Set
    End Property

    Public Overridable Property SubscribedQualifierFacts() As DataItemCollection(Of Renvetro.Data.DataItem)
        Get
            ' Created empty on first read, so callers never receive Nothing.
            If Me._subscribedQualifierFacts Is Nothing Then Me._subscribedQualifierFacts = New DataItemCollection(Of Renvetro.Data.DataItem)
            Return Me._subscribedQualifierFacts
        End Get
        Set(ByVal Value As DataItemCollection(Of Renvetro.Data.DataItem))
            ' The previous collection is disposed when it implements IDisposable, so assigning
            ' Nothing releases the old one.
            If Not Me._subscribedQualifierFacts Is Nothing Then If TypeOf Me._subscribedQualifierFacts Is IDisposable Then DirectCast(Me._subscribedQualifierFacts, IDisposable).Dispose()
            Me._subscribedQualifierFacts = Value
        End Set
    End Property

    Private Sub InitializeSubscribedQualifierFacts(ByVal qualifierFacts As IDataItemCollection)
        ' Assigning Nothing disposes any earlier collection, and the following Add calls go
        ' through the getter, which creates a fresh one. A Nothing argument therefore leaves an
        ' empty collection, not the old contents.
        Me.SubscribedQualifierFacts = Nothing
        If Not qualifierFacts Is Nothing Then
            Dim i As DataItem
            ' Each element is cast to DataItem. An element of another type raises
            ' InvalidCastException.
            For Each i In qualifierFacts
                Me.SubscribedQualifierFacts.Add(i)
            Next
        End If
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag is set first, so a second Dispose call does nothing.
        If Not Me.disposedValue Then
            Me.disposedValue = True
            If disposing Then
                ' get rid of managed resources
                Try
                    ' Both collections must be present to remove the FactChanged subscription. Any
                    ' exception during this handler removal is discarded so Dispose still
                    ' completes.
                    If Not Me._dataItemCollection Is Nothing AndAlso Not Me._outlineNodes Is Nothing Then
                        RemoveHandler _dataItemCollection.FactChanged, AddressOf Me._outlineNodes.NotifyFactChanged
                    End If
                    Call RemoveItemChangedHandlers(Me.OutlineNodes)
                    Call RemoveRelationNodeHandlers(Me.RelationNodes, Me.OutlineNodes, True)
                Catch ex As Exception
                End Try

            End If

        End If

    End Sub

    Public Overridable Sub OnOutlineFactoryEvent(ByVal sender As Object, ByVal e As OutlineFactoryEventArgs) Implements IOutlineFactory.OnOutlineFactoryEvent
        RaiseEvent OutlineFactoryEvent(sender, e)
    End Sub

    Public Property UseQualifiersCache() As Boolean Implements IOutlineFactory.UseQualifiersCache
        Get
            Return Me._useQualifiersCache
        End Get
        Set(ByVal Value As Boolean)
            Me._useQualifiersCache = Value
        End Set
    End Property

#Region " IDisposable Support "
    'NOTE: BEI ÄNDERUNG DES EDITORS NICHT ÄNDERN
    Private disposedValue As Boolean = False        ' So ermitteln, dass redundante Aufrufe auftreten.
    ''' <summary>
    ''' Finalization is suppressed after the managed cleanup in Dispose(True).
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern dieses Code nicht. Schreiben Sie Ihren Bereinigungscode in Dispose(ByVal disposing As Boolean)
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Property UseOutlineNumbering() As Boolean Implements IOutlineFactory.UseOutlineNumbering
        Get
            Return Me._useOutlineNumbering
        End Get
        Set(ByVal Value As Boolean)
            Me._useOutlineNumbering = Value
        End Set
    End Property

    ''' <summary>
    ''' erleichtert die Identifikation, wenn mehrere OutlineFactories eine Collection bedienen.
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks>Bisher kein Anlass, die ID mit andern Daten als mit outlinefactory 
    ''' zu füllen zu müssen. Der Wert ist ohnehin nicht fortschreibungsfähig.</remarks>
    Public Property ID() As String Implements IOutlineFactory.ID
        Get
            Return Me._id
        End Get
        Set(ByVal Value As String)
            Me._id = Value
        End Set
    End Property

End Class

''' <summary>
''' Derives from CancelEventArgs, so handlers of Before events can set Cancel and the factory can
''' check it.
''' </summary>
<CLSCompliant(True)> _
Public Class OutlineFactoryEventArgs
    Inherits System.ComponentModel.CancelEventArgs
    Private _node As IOutlineNode
    Private _action As OutlineFactoryAction
    Private _item As IDataItem
    Private _groupID As String
    Private _iD As String
    Private _longID As String


    ''' <summary>
    ''' When a node is given, its IDs take precedence over the item. The item is used only when the
    ''' node is Nothing, and then LongID is built as group and item ID, for example group "G1" and
    ''' ID "7" give "G1/7".
    ''' </summary>
    Public Sub New(ByVal action As OutlineFactoryAction, ByVal node As IOutlineNode, ByVal item As IDataItem)
        MyBase.New()

        Me._node = node
        Me._action = action
        Me._item = item
        If Not Me._node Is Nothing Then
            Me._iD = Me._node.ID
            Me._longID = node.LongID
            Me._groupID = node.dataGroup.ID
        ElseIf Not Me._item Is Nothing Then
            Me._iD = item.ID
            Me._groupID = item.DataGroup.ID
            Me._longID = _groupID & "/" & _iD
        End If
    End Sub

    Public Sub New(ByVal action As OutlineFactoryAction, ByVal item As IDataItem)
        MyBase.New()

        Me._action = action
        Me._item = item
        If Not Me._item Is Nothing Then
            Me._iD = item.ID
            Me._groupID = item.DataGroup.ID
            Me._longID = _groupID & "/" & _iD
        End If
    End Sub

    ''' <summary>
    ''' An empty groupID leaves LongID Nothing, for example ("", "7") gives ID "7", GroupID "" and
    ''' no LongID.
    ''' </summary>
    Public Sub New(ByVal action As OutlineFactoryAction, ByVal groupID As String, ByVal id As String)
        MyBase.New()

        Me._action = action
        Me._groupID = groupID
        Me._iD = id
        If groupID <> "" Then
            Me._longID = groupID & "/" & id
        End If
    End Sub

    ''' <summary>
    ''' All three identifiers come from the node. A Nothing node leaves them Nothing.
    ''' </summary>
    Public Sub New(ByVal action As OutlineFactoryAction, ByVal node As IOutlineNode)
        MyBase.New()

        Me._node = node
        Me._action = action
        If Not Me._node Is Nothing Then
            Me._iD = Me._node.ID
            Me._longID = node.LongID
            Me._groupID = node.dataGroup.ID
        End If
    End Sub

    Public Sub New(ByVal action As OutlineFactoryAction)
        MyBase.New()

        Me._action = action
    End Sub

    Public ReadOnly Property GroupID() As String
        Get
            Return Me._groupID
        End Get
    End Property

    Public ReadOnly Property ID() As String
        Get
            Return Me._iD
        End Get
    End Property

    Public ReadOnly Property LongID() As String
        Get
            Return Me._longID
        End Get
    End Property

    Public ReadOnly Property Item() As IDataItem
        Get
            Return Me._item
        End Get
    End Property

    ''' <summary>
    ''' Node is the only writable property, so handlers can attach or replace the node after the
    ''' event object is created.
    ''' </summary>
    Public Property Node() As IOutlineNode
        Get
            Return Me._node
        End Get
        Set(ByVal Value As IOutlineNode)
            Me._node = Value
        End Set
    End Property

    Public ReadOnly Property Action() As OutlineFactoryAction
        Get
            Return Me._action
        End Get
    End Property
End Class

''' <summary>
''' T must be an OutlineTreeNode with a parameterless constructor, so the wrapped collection can
''' create nodes of the caller's type.
''' </summary>
Public Class OutlineFactoryTreeview(Of T As {OutlineTreeNode, New})
    Inherits OutlineFactoryBase(Of T)

    Public Sub New(ByVal contentModel As ContentModel, ByVal relationNodes As IRelationNodeCollection, ByVal outlineNodes As TreeNodeCollection, ByVal qualifierFacts As Object)
        ' qualifierFacts is typed Object and cast here. Nothing passes through, while an object
        ' that is not an IDataItemCollection throws InvalidCastException.
        MyBase.New(contentModel, relationNodes, DirectCast(qualifierFacts, IDataItemCollection))
        ' Wraps the Windows Forms TreeNodeCollection. Assigning the wrapper through OutlineNodes
        ' also sets its Factory to this instance.
        Dim col As New OutlineTreeNodeCollection(Of T)(outlineNodes, "")
        MyBase.OutlineNodes = col

    End Sub

    Public Sub New(ByVal contentmodel As ContentModel, ByVal dataItems As IDataItemCollection, ByVal outlineNodes As TreeNodeCollection, ByVal qualifierFacts As IDataItemCollection)

        MyBase.New(contentmodel, dataItems, qualifierFacts)
        Me.ContentModel = contentmodel
        Dim col As New OutlineTreeNodeCollection(Of T)(outlineNodes, "")
        MyBase.OutlineNodes = col
    End Sub

    Public Overrides Sub NotifyFactChanged(ByVal sender As Object, ByVal e As Renvetro.Fact.FactChangedEventArgs)
        ' Expanded states are only captured when auto refresh is on, since the base method
        ' otherwise does not rebuild.
        Dim nodeExpandedState As Hashtable = New Hashtable
        If Me.OutlineNodes.UseAutoRefresh Then
            ' State is saved before the rebuild, keyed by node ID, because rebuilding replaces the
            ' TreeNode instances.
            Call SaveNodeExpandedState(Me.OutlineNodes, nodeExpandedState)
            MyBase.NotifyFactChanged(sender, e)
            Call RestoreNodeExpandedState(Me.OutlineNodes, nodeExpandedState)
        End If
    End Sub

    Public Overrides Sub Refresh()
        Dim nodeExpandedState As Hashtable = New Hashtable
        ' The same save, rebuild and restore sequence as in NotifyFactChanged, but it always runs
        ' without checking UseAutoRefresh.
        Call SaveNodeExpandedState(Me.OutlineNodes, nodeExpandedState)
        MyBase.Refresh()
        Call RestoreNodeExpandedState(Me.OutlineNodes, nodeExpandedState)
    End Sub

    Private Sub SaveNodeExpandedState(ByVal nodes As IOutlineNodeCollection, ByVal nodeExpandedState As Hashtable)
        If nodes Is Nothing Then
            Exit Sub
        End If
        If nodes.Count = 0 Then
            Exit Sub
        End If
        ' Depth first over the whole tree. The first node seen with an ID keeps its entry, and
        ' later duplicates of that ID are skipped but their children are still visited.
        For Each node As IOutlineNode In nodes
            If Not nodeExpandedState.ContainsKey(node.ID) Then
                Try
                    ' A node without children is recorded as expanded. If reading its children or
                    ' casting it to TreeNode fails, the node is also recorded as True.
                    If node.Nodes.Count = 0 Then
                        nodeExpandedState.Add(node.ID, True)
                    Else
                        nodeExpandedState.Add(node.ID, DirectCast(node, TreeNode).IsExpanded)
                    End If
                Catch
                    nodeExpandedState.Add(node.ID, True)
                End Try
            End If
            Call SaveNodeExpandedState(node.Nodes, nodeExpandedState)
        Next node
    End Sub

    Private Sub RestoreNodeExpandedState(ByVal nodes As IOutlineNodeCollection, ByVal nodeExpandedState As Hashtable)
        If nodes Is Nothing Then
            Exit Sub
        End If
        If nodes.Count = 0 Then
            Exit Sub
        End If
        For Each node As IOutlineNode In nodes
            ' Saved True expands the node, and saved False leaves it as the rebuild created it. An
            ' ID not seen before the rebuild is expanded, for example a collapsed node "A" stays
            ' collapsed while a newly added node "B" opens.
            If nodeExpandedState.ContainsKey(node.ID) Then
                If CBool(nodeExpandedState(node.ID)) Then DirectCast(node, TreeNode).Expand()
            Else
                ' Every node in the collection is cast to TreeNode, so a non-TreeNode element
                ' raises InvalidCastException here.
                DirectCast(node, TreeNode).Expand()
            End If
            Call RestoreNodeExpandedState(node.Nodes, nodeExpandedState)
        Next

    End Sub


#Region " MEF "
    ''' <summary>
    ''' Both overloads fall back to a full Refresh, with the expanded state preserved.
    ''' </summary>
    Public Overrides Sub RefreshOptimized()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The node argument is ignored, and the whole outline is rebuilt.
    ''' </summary>
    Public Overrides Sub RefreshOptimized(ByVal node As IOutlineNode)
        Me.Refresh()
    End Sub
#End Region


End Class
