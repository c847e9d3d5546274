Imports Renvetro.Fact

''' <summary>
''' Building the outline nodes from relation nodes or from a data item collection, and wiring
''' each node to the changes of its item, of the qualifier facts and of its relation node.
''' </summary>
Partial Public MustInherit Class OutlineFactoryBase(Of T As IOutlineNode)

#Region " Build "

    ''' <summary>
    ''' One node per relation node, parent before children. The item is looked up in the content
    ''' model's data groups by the relation's long ID; a relation whose item is missing gives no
    ''' node. A BeforeNodeAdded handler can cancel a node, and with it its children.
    ''' </summary>
    Private Sub BuildOutlineFromRelationNodesSub(ByVal rootNodes As IOutlineNodeCollection, ByVal nodes As IOutlineNodeCollection, _
                                                 ByVal relationNodes As IEnumerable, ByVal parentNode As IOutlineNode)
        If relationNodes Is Nothing Then Exit Sub

        For Each relationNode As RelationNode In relationNodes
            RemoveHandler relationNode.GetDataItemEvent, AddressOf Me.NotifyGetDataItem
            AddHandler relationNode.GetDataItemEvent, AddressOf Me.NotifyGetDataItem
            RemoveHandler relationNode.RelationNodesChanged, AddressOf rootNodes.NotifyRelationNodesChanged
            AddHandler relationNode.RelationNodesChanged, AddressOf rootNodes.NotifyRelationNodesChanged

            Dim item As IDataItem = relationNode.GetDataItem()
            If item Is Nothing Then Continue For

            Dim node As T = CreateNode(item, parentNode, rootNodes)
            node.RelationNode = relationNode

            If AddNode(nodes, node, item) Then
                Call BuildOutlineFromRelationNodesSub(rootNodes, node.Nodes, relationNode.Nodes, node)
            End If
        Next
    End Sub

    ''' <summary>
    ''' One top-level node per item, in the order of the collection.
    ''' </summary>
    Private Sub BuildOutlineFromDataItemCollectionSub(ByVal nodes As IOutlineNodeCollection, ByVal dataItems As IDataItemCollection)
        If dataItems Is Nothing Then Exit Sub

        For Each item As IDataItem In dataItems
            Dim node As T = CreateNode(item, Nothing, nodes)
            If TypeOf node Is OutlineNode Then
                CType(CObj(node), OutlineNode).CachedDataItem = item
            End If
            AddNode(nodes, node, item)
        Next
    End Sub

    Private Function CreateNode(ByVal item As IDataItem, ByVal parentNode As IOutlineNode, ByVal rootNodes As IOutlineNodeCollection) As T
        Dim node As T = Activator.CreateInstance(Of T)()
        node.ID = item.ID
        If TypeOf item Is ITitle Then
            node.Title = CType(item, ITitle).Title
        Else
            node.Title = item.ToString()
        End If
        node.CleanTitle = node.Title
        node.DataGroup = item.DataGroup
        node.DataItemType = item.GetType()
        node.Parent = parentNode
        If parentNode Is Nothing Then node.RootOutline = rootNodes

        If TypeOf node Is OutlineNode Then
            With CType(CObj(node), OutlineNode)
                .ActionServiceHandler = Me.ActionServicehandler
                If TypeOf item Is Renvetro.Expert.IQualifiers AndAlso CType(item, Renvetro.Expert.IQualifiers).Qualifiers IsNot Nothing Then
                    .Qualifiers = CType(item, Renvetro.Expert.IQualifiers).Qualifiers
                Else
                    .Qualifiers = New Renvetro.Expert.ConditionCollection
                End If
            End With
        End If
        Return node
    End Function

    ''' <summary>
    ''' Adds the node between BeforeNodeAdded and AfterNodeAdded, and wires it to the changes of
    ''' its item and of the qualifier facts. False when a handler cancelled it.
    ''' </summary>
    Private Function AddNode(ByVal nodes As IOutlineNodeCollection, ByVal node As T, ByVal item As IDataItem) As Boolean
        Dim e As New OutlineFactoryEventArgs(OutlineFactoryAction.BeforeNodeAdded, node, item)
        Me.OnOutlineFactoryEvent(Me, e)
        If e.Cancel Then Return False

        nodes.Add(node)
        Me.OnOutlineFactoryEvent(Me, New OutlineFactoryEventArgs(OutlineFactoryAction.AfterNodeAdded, node, item))
        AddItemChangedHandlers(node)
        Return True
    End Function

    ''' <summary>
    ''' Answers a relation node's request for its item from the content model's data groups; a
    ''' bare ID is looked for in every group.
    ''' </summary>
    Private Sub NotifyGetDataItem(ByVal sender As Object, ByVal e As GetDataItemEventArgs)
        If Me._contentModel Is Nothing Then Exit Sub
        If e.GroupID Is Nothing Then
            e.Item = Me._contentModel.Data.DataGroups.GetDataItem(e.ID, True)
        Else
            e.Item = Me._contentModel.Data.DataGroups.GetDataItem(ParseLongID.GetLongID(e.GroupID, e.ID), False)
        End If
    End Sub

#End Region

#Region " Handlers "

    Private Function GetItemGroup(ByVal node As IOutlineNode) As IDataItemCollection
        If Me._contentModel Is Nothing OrElse node.DataGroup Is Nothing Then Return Nothing
        If Not Me._contentModel.Data.DataGroups.Contains(node.DataGroup.ID) Then Return Nothing
        Return Me._contentModel.Data.DataGroups(node.DataGroup.ID)
    End Function

    Private Sub AddItemChangedHandlers(ByVal node As T)
        Dim group As IDataItemCollection = GetItemGroup(node)
        If group IsNot Nothing Then
            RemoveHandler group.FactChanged, AddressOf node.NotifyFactChanged
            AddHandler group.FactChanged, AddressOf node.NotifyFactChanged
        End If
        If Me._useQualifiers Then
            RemoveHandler Me.SubscribedQualifierFacts.FactChanged, AddressOf node.NotifyFactChanged
            AddHandler Me.SubscribedQualifierFacts.FactChanged, AddressOf node.NotifyFactChanged
        End If
        If Me._outlineNodes IsNot Nothing Then
            RemoveHandler node.AfterRefresh, AddressOf Me._outlineNodes.NotifyAfterRefresh
            AddHandler node.AfterRefresh, AddressOf Me._outlineNodes.NotifyAfterRefresh
        End If
    End Sub

    ''' <summary>
    ''' Detaches every node, at every depth, from the changes it was wired to.
    ''' </summary>
    Private Sub RemoveItemChangedHandlers(ByVal nodes As IOutlineNodeCollection)
        If nodes Is Nothing Then Exit Sub

        For Each node As IOutlineNode In nodes
            Dim group As IDataItemCollection = GetItemGroup(node)
            If group IsNot Nothing Then
                RemoveHandler group.FactChanged, AddressOf node.NotifyFactChanged
            End If
            If Me._subscribedQualifierFacts IsNot Nothing Then
                RemoveHandler Me._subscribedQualifierFacts.FactChanged, AddressOf node.NotifyFactChanged
            End If
            If Me._outlineNodes IsNot Nothing Then
                RemoveHandler node.AfterRefresh, AddressOf Me._outlineNodes.NotifyAfterRefresh
            End If
            If node.Nodes IsNot Nothing AndAlso node.Nodes.Count > 0 Then
                Call RemoveItemChangedHandlers(node.Nodes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Detaches the relation nodes, at every depth, from the outline. The item requests stay
    ''' answered unless removeGetDataItemHandlers is set.
    ''' </summary>
    Private Sub RemoveRelationNodeHandlers(ByVal relationNodes As IEnumerable, ByVal outlineNodes As IOutlineNodeCollection, ByVal removeGetDataItemHandlers As Boolean)
        If relationNodes Is Nothing Then Exit Sub

        For Each relationNode As RelationNode In relationNodes
            If outlineNodes IsNot Nothing Then
                RemoveHandler relationNode.RelationNodesChanged, AddressOf outlineNodes.NotifyRelationNodesChanged
            End If
            If removeGetDataItemHandlers Then
                RemoveHandler relationNode.GetDataItemEvent, AddressOf Me.NotifyGetDataItem
            End If
            Call RemoveRelationNodeHandlers(relationNode.Nodes, outlineNodes, removeGetDataItemHandlers)
        Next
    End Sub

#End Region

End Class
