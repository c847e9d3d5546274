Imports System.Collections
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Text


Imports Renvetro.Data.Common
Imports Renvetro.Data.Sections
Imports Renvetro.Fact

''' <summary>
''' Defines generic type of collection collection with Add, Insert, Remove, Contains, and Index (IOutlineNodeCollection interface)
''' </summary>
''' <remarks></remarks>
<CLSCompliant(True)> Public MustInherit Class OutlineNodeCollectionBase(Of T As IOutlineNode)
    Implements IOutlineNodeCollection

#Region "Delegates..."
#End Region

#Region "Available Events..."

    ''' <summary>
    ''' Event is executed when data is about to be updated
    ''' </summary>
    ''' <remarks></remarks>
    Public Event BeginUpdate As IOutlineNodeCollection.BeginUpdateHandler Implements IOutlineNodeCollection.BeginUpdate

    ''' <summary>
    ''' Event is executed when data has been updated
    ''' </summary>
    ''' <remarks></remarks>
    Public Event EndUpdate As IOutlineNodeCollection.EndUpdateHandler Implements IOutlineNodeCollection.EndUpdate

    ''' <summary>
    ''' Event is executed after refresh
    ''' </summary>
    ''' <remarks></remarks>
    Public Event AfterRefresh As IOutlineNodeCollection.AfterRefreshHandler Implements IOutlineNodeCollection.AfterRefresh

    ''' <summary>
    ''' Event is executed after optimized refresh
    ''' </summary>
    ''' <remarks></remarks>
    Public Event AfterRefreshOptimized As IOutlineNodeCollection.AfterRefreshOptimizedHandler Implements IOutlineNodeCollection.AfterRefreshOptimized


#End Region

#Region "Public Properties..."

    ''' <summary>
    ''' An identifier used to identify this collection
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ID() As String Implements IOutlineNodeCollection.ID
        Get
            Return _ID
        End Get
        Set(ByVal Value As String)
            _ID = Value
        End Set
    End Property

#End Region

#Region "Public methods..."

    ' <summary>
    ' Add object to the collection
    ' </summary>
    ' <remarks></remarks>
    Public Function Add(ByVal key As String, ByVal title As String, ByVal dataGroup As DataGroupEnum) As T

        Dim node As T
        ' Create an instance
        node = Activator.CreateInstance(Of T)()
        node.ID = key
        node.Title = title
        ' CleanTitle keeps the title without an outline number. ApplyOutlineNumbers builds
        ' Title from it, and RemoveOutlineNumbers restores Title from it.
        node.CleanTitle = title
        node.DataGroup = dataGroup

        Add(node)

        Return node

    End Function


    Private Function IOutlineNodeCollection_Add(ByVal dataItem As IDataItem) As IOutlineNode Implements IOutlineNodeCollection.Add

        Return Add(dataItem)

    End Function

    ' <summary>
    ' Add object to the collection
    ' </summary>
    ' <remarks></remarks>
    Public Function Add(ByVal dataItem As IDataItem) As T

        Dim node As IOutlineNode

        ' Create an instance
        node = Activator.CreateInstance(Of T)()
        node.ID = dataItem.ID

        ' Prepare node
        If TypeOf dataItem Is PlanItem Then
            node.Title = CType(dataItem, PlanItem).Title
        Else
            node.Title = dataItem.ToString()
        End If

        node.CleanTitle = node.Title
        node.DataGroup = dataItem.DataGroup

        ' Only OutlineNode instances cache the data item. Other node types have to obtain it
        ' later through GetDataItem.
        If TypeOf node Is OutlineNode Then
            CType(node, OutlineNode).CachedDataItem = dataItem
        End If

        Add(CType(node, T))

        Return CType(node, T)

    End Function


    ''' <summary>
    ''' Add an RelationNode as an outline node
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="title"></param>
    ''' <param name="dataGroup"></param>
    ''' <param name="dataItemType"></param>
    ''' <param name="parentNode"></param>
    ''' <returns></returns>
    Public Function Add(ByVal key As String, ByVal title As String, ByVal dataGroup As DataGroupEnum, ByVal dataItemType As System.Type, ByVal parentNode As IOutlineNode) As T

        Dim node As T

        ' Create an instance
        node = Activator.CreateInstance(Of T)()
        node.ID = key
        node.Title = title
        node.CleanTitle = title
        node.DataGroup = dataGroup
        node.DataItemType = dataItemType

        Add(node)

        Return node

    End Function

    ' <summary>
    ' Select node by its unique key
    ' </summary>
    ' <remarks></remarks>
    Public Function SelectSingleNode(ByVal key As String) As T

        ' Declare variables
        Dim node As T
        Dim returnNode As T = Nothing

        ' Find node by its key property
        If Contains(key) = True Then

            ' Return node
            returnNode = Me.Item(key)

        Else

            ' Search recursively through the nodes
            For Each node In Me

                ' Test collection children for node
                returnNode = CType(node.Nodes.SelectSingleNode(key), T)

                If returnNode IsNot Nothing Then
                    Exit For
                End If

            Next

        End If

        Return returnNode

    End Function

    ' <summary>
    ' Select all nodes by its unique (dataItem.ID) key
    ' </summary>
    ' <remarks></remarks>
    Public Function SelectNodes(ByVal key As String) As Collection(Of T)

        ' Declare variables
        Dim returnNodes As New Collection(Of T)
        Dim node As T
        Dim currNode As T = Nothing

        ' First check children
        If Contains(key) Then
            For Each node In Me
                If node.ID = key Then
                    returnNodes.Add(node)
                End If
            Next
        End If

        ' Recursively find node by its key property
        For Each currNode In Me

            ' Search children
            currNode.Nodes.SelectNodes(key, returnNodes)

        Next

        Return returnNodes

    End Function


    ''' <summary>
    ''' Select all nodes by its unique key
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="outlineNodes"></param>
    ''' <remarks></remarks>
    Public Sub SelectNodes(ByVal key As String, ByRef outlineNodes As Object) Implements IOutlineNodeCollection.SelectNodes

        ' Convert to a suitable array type
        Dim returnNodes As Collection(Of T)

        ' Declare variables
        Dim node As T
        Dim currNode As T = Nothing

        ' Convert outlineNodes to typed collection to maintain compatability
        returnNodes = CType(outlineNodes, Collection(Of T))

        ' First check children
        If Contains(key) = True Then
            For Each node In Me
                If node.ID = key Then
                    outlineNodes.Add(node)
                End If
            Next
        End If

        ' Recursively find node by its key property
        For Each currNode In Me

            ' Search children
            currNode.Nodes.SelectNodes(key, outlineNodes)

        Next

    End Sub

    Private Sub IOutlineNodeCollection_Add(ByVal item As IOutlineNode) Implements IOutlineNodeCollection.Add

        Add(CType(item, T))

    End Sub

    Private Function IOutlineNodeCollection_Add(ByVal key As String, ByVal title As String, ByVal dataGroup As DataGroupEnum) As IOutlineNode Implements IOutlineNodeCollection.Add

        Return Add(key, title, dataGroup)

    End Function

    Private Property IOutlineNodeCollection_Item(ByVal index As Integer) As IOutlineNode Implements IOutlineNodeCollection.Item
        Get
            Return Item(index)
        End Get
        Set(ByVal Value As IOutlineNode)
            ' The interface indexers are read-only in practice, and every set throws.
            Throw New InvalidOperationException("Not implemented")
        End Set
    End Property

    Private Property IOutlineNodeCollection_Item(ByVal key As String) As IOutlineNode Implements IOutlineNodeCollection.Item
        Get
            Return Item(key)
        End Get
        Set(ByVal Value As IOutlineNode)
            Throw New InvalidOperationException("Not implemented")
        End Set
    End Property

    Private Property IOutlineNodeCollection_Item(ByVal key As String, ByVal groupID As String) As IOutlineNode Implements IOutlineNodeCollection.Item
        Get
            Return Item(key, groupID)
        End Get
        Set(ByVal Value As IOutlineNode)
            Throw New InvalidOperationException("Not implemented")
        End Set
    End Property

    ''' <summary>
    ''' Collection(Of T) cannot be handed out as Collection(Of IOutlineNode), so the matches are
    ''' copied one by one into a new collection.
    ''' </summary>
    Private Function IOutlineNodeCollection_SelectNodes(ByVal key As String) As System.Collections.ObjectModel.Collection(Of IOutlineNode) Implements IOutlineNodeCollection.SelectNodes

        Dim returnNodes As Collection(Of IOutlineNode)
        Dim returnNode As T

        returnNodes = New Collection(Of IOutlineNode)

        For Each returnNode In SelectNodes(key)
            returnNodes.Add(returnNode)
        Next

        Return returnNodes

    End Function

    Private Function IOutlineNodeCollection_SelectSingleNode(ByVal key As String) As IOutlineNode Implements IOutlineNodeCollection.SelectSingleNode

        Return SelectSingleNode(key)

    End Function

    ''' <summary>
    ''' Select node by matching RelationNode
    ''' </summary>
    ''' <param name="relation"></param>
    ''' <returns></returns>
    Private Function IOutlineNodeCollection_SelectSingleNode(ByVal relation As RelationNode) As IOutlineNode Implements IOutlineNodeCollection.SelectSingleNode

        If relation Is Nothing Then
            Return Nothing
        End If

        ' Select set of available nodes by Key
        Dim nodes As System.Collections.ObjectModel.Collection(Of IOutlineNode) = Me.IOutlineNodeCollection_SelectNodes(relation.ID)

        ' Loop through nodes until RelationNode matches
        For Each node As IOutlineNode In nodes

            ' Compare relation node references
            If node.RelationNode Is relation Then

                Return node

            End If

        Next

        ' If no match is found, return nothing
        Return Nothing

    End Function

    Private Function IOutlineNodeCollection_SelectSingleNode(ByVal key As String, ByVal groupID As String) As IOutlineNode Implements IOutlineNodeCollection.SelectSingleNode

        Dim returnNode As T = Nothing

        ' Find node by its key property
        If Contains(key) Then

            ' Return node
            returnNode = Me.Item(key, groupID)

        End If

        ' Unlike the key-only overload, a key found at this level with a non-matching groupID
        ' still falls through to the recursive search.
        If returnNode Is Nothing Then

            ' Search recursively through the nodes
            For Each node As T In Me

                ' Test collection children for node
                returnNode = CType(node.Nodes.SelectSingleNode(key, groupID), T)

                If returnNode IsNot Nothing Then
                    Exit For
                End If

            Next

        End If

        Return returnNode

    End Function

    ' <summary>
    ' Gets or sets OutlineNode factory for this collection
    ' </summary>
    ' <remarks></remarks>
    Friend Property Factory() As IOutlineFactory Implements IOutlineNodeCollection.Factory
        Get
            Return _factory
        End Get
        Set(ByVal Value As IOutlineFactory)
            _factory = Value
        End Set
    End Property


    ' <summary>
    ' Copies collection to array
    ' </summary>
    ' <remarks></remarks>
    Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
    End Sub

    ' <summary>
    ' Receives a notification that we should refresh after the node structure has changed
    ' </summary>
    ' <remarks></remarks>
    Sub NotifyAfterRefresh(ByVal sender As Object) Implements IOutlineNodeCollection.NotifyAfterRefresh

        ' With auto refresh off the notification is dropped. Nothing is queued for a later
        ' refresh.
        If _useAutoRefresh = True Then

            If TypeOf sender Is IOutlineNode Then

                ' Refresh for specific node
                RefreshOptimized(CType(sender, IOutlineNode))

            Else

                ' Refresh collection
                RefreshOptimized()

            End If

        End If

    End Sub


    ''' <summary>
    ''' Receives a notification that a Fact has been changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Overridable Sub NotifyFactChanged(ByVal sender As Object, ByVal e As FactChangedEventArgs) Implements IOutlineNodeCollection.NotifyFactChanged

        Dim currNode As T
        Dim nodeList As Collection(Of T)

        ' Only refresh if autoRefresh is set to TRUE
        If _useAutoRefresh Then

            ' Updated and Rebuilt need a full factory refresh. Renamed only refreshes the
            ' affected nodes, and any other action does an optimized refresh of the whole
            ' collection.
            Select Case e.Action

                Case FactChangedAction.Updated, FactChangedAction.Rebuilt

                    ' Item has been modified, toggles on/off, requires a full refresh
                    Refresh()

                Case FactChangedAction.Renamed
                    ' Item has been renamed, no need for full refresh, just update node
                    If TypeOf e.Item Is IOutlineNode Then

                        ' Single node
                        RefreshOptimized(CType(e.Item, IOutlineNode))

                    Else

                        ' Multiple nodes with same title (because hidden by a bucket)
                        nodeList = Me.SelectNodes(e.Item.ID)

                        If nodeList IsNot Nothing Then

                            ' Refresh all nodes
                            For Each currNode In nodeList

                                RefreshOptimized(currNode)

                            Next

                        End If

                    End If

                Case Else
                    ' Optimized refresh
                    RefreshOptimized()

            End Select

        End If

    End Sub


    Friend Overridable Sub NotifyRelationNodesChanged(ByVal sender As Object, ByVal e As RelationNodesChangedEventArgs)

        ' Relation changes always trigger a full refresh when auto refresh is on, whatever the
        ' event arguments contain.
        If _useAutoRefresh Then

            Refresh()

        End If

    End Sub

    Private Sub IOutlineNodeCollection_NotifyRelationNodesChanged(ByVal sender As Object, ByVal e As RelationNodesChangedEventArgs) Implements IOutlineNodeCollection.NotifyRelationNodesChanged

        Me.NotifyRelationNodesChanged(sender, e)

    End Sub

    ' <summary>
    ' Refresh factory
    ' </summary>
    ' <remarks></remarks>
    Public Overridable Sub Refresh() Implements IOutlineNodeCollection.Refresh

        ' Notify sender
        OnBeginUpdate(Me)

        If _factory IsNot Nothing Then
            _factory.Refresh()
        End If

        ' Notify sender
        OnEndUpdate(Me)

    End Sub

    ' <summary>
    ' Refresh factory
    ' </summary>
    ' <remarks></remarks>
    Public Sub RefreshOptimized() Implements IOutlineNodeCollection.RefreshOptimized

        ' Notify sender
        OnBeginUpdate(Me)

        If _factory IsNot Nothing Then
            _factory.RefreshOptimized()

            ' Notify listeners that nodes have been updated
            RaiseEvent AfterRefresh(Me)

        End If

        ' Notify sender
        OnEndUpdate(Me)

    End Sub

    ' <summary>
    ' Refresh factory
    ' </summary>
    ' <remarks></remarks>
    Public Sub RefreshOptimized(ByVal node As IOutlineNode) Implements IOutlineNodeCollection.RefreshOptimized

        ' Notify sender
        OnBeginUpdate(Me)

        If _factory IsNot Nothing Then

            ' Do optimized refresh
            _factory.RefreshOptimized(node)

            ' Notify listeners that nodes have been updated
            RaiseEvent AfterRefreshOptimized(Me, node)

        End If

        ' Notify sender
        OnEndUpdate(Me)

    End Sub

    ''' <summary>
    ''' Defines whether the collection should use and auto refresh or build the structure manually
    ''' </summary>
    ''' <remarks></remarks>
    Public Property UseAutoRefresh() As Boolean Implements IOutlineNodeCollection.UseAutoRefresh
        Get
            Return _useAutoRefresh
        End Get
        Set(ByVal Value As Boolean)
            _useAutoRefresh = Value
        End Set
    End Property


    Private Sub IOutlineNodeCollection_Remove(ByVal item As IOutlineNode) Implements IOutlineNodeCollection.Remove

        Remove(item)

    End Sub

    ' <summary>
    ' Calls BeginUpdate event
    ' </summary>
    ' <remarks></remarks>
    Public Overridable Sub OnBeginUpdate(ByVal sender As Object) Implements IOutlineNodeCollection.OnBeginUpdate
        RaiseEvent BeginUpdate(sender)
    End Sub

    ' <summary>
    ' Calls EndUpdate event
    ' </summary>
    ' <remarks></remarks>
    Public Overridable Sub OnEndUpdate(ByVal sender As Object) Implements IOutlineNodeCollection.OnEndUpdate
        RaiseEvent EndUpdate(sender)
    End Sub


    ''' <summary>
    ''' Returns a collection containing the sibling nodes at the same level, this assumes the sibling nodes are the same datatype
    ''' </summary>
    ''' <param name="node"></param>
    ''' <returns></returns>
    Function SelectSiblingNodes(ByVal node As IOutlineNode) As IOutlineNodeCollection Implements IOutlineNodeCollection.SelectSiblingNodes

        ' Any failure, such as a node without a RelationNode, yields Nothing. A node whose
        ' parent relation has no outline node in this tree, including a root relation, also
        ' gets Nothing rather than this collection.
        Try

            ' Select parent relationNode
            Dim parentRelationNode As RelationNode = node.RelationNode.ParentNode

            ' Select parent outline node
            Dim parentNode As IOutlineNode = IOutlineNodeCollection_SelectSingleNode(parentRelationNode)

            ' Return nodes of parent
            If parentNode IsNot Nothing Then

                Return parentNode.Nodes

            Else

                Return Nothing

            End If

        Catch ex As Exception
            ' Do nothing
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the next node at the current level (siblings of selected node).
    ''' </summary>
    ''' <param name="node"></param>
    ''' <returns></returns>
    Function SelectNextSiblingNode(ByVal node As IOutlineNode) As IOutlineNode Implements IOutlineNodeCollection.SelectNextSiblingNode

        ' Declare variables
        Dim nextNode As IOutlineNode = Nothing
        Dim foundFromNode As Boolean = False

        ' Return nodes of parent
        Dim childNodes As IOutlineNodeCollection = SelectSiblingNodes(node)

        If childNodes IsNot Nothing Then

            ' Siblings are matched by RelationNode reference. The last sibling, or a node not
            ' found among its siblings, gives Nothing.
            For Each currNode As IOutlineNode In childNodes

                If foundFromNode = True Then

                    ' This is the next node
                    nextNode = currNode

                    Exit For

                Else

                    ' See if we've reached the starting point (node)
                    If currNode.RelationNode Is node.RelationNode Then

                        ' From now on, return next node
                        foundFromNode = True

                    End If

                End If

            Next

        End If

        Return nextNode

    End Function


#Region "Visitor Methods..."

    ''' <summary>
    ''' Visits all nodes
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Accept(ByVal visitor As IVisitor) Implements IOutlineNodeCollection.Accept

        ' The total is computed only while it is still zero. A visitor that already carries a
        ' count keeps it, even across several collections.
        If visitor.VisitorTotalCount = 0 Then

            ' Call auxillary method to assign correct total count
            Me.SetVisitorTotalCount(visitor, Me)

        End If

        Dim currItem As IOutlineNode
        Dim isQualified As Boolean

        For Each currItem In Me

            isQualified = True

            ' Only OutlineNode instances can be excluded as unqualified. Other node types are
            ' always visited.
            If TypeOf currItem Is OutlineNode Then
                isQualified = CType(currItem, OutlineNode).IsQualified
            End If

            If isQualified Then

                ' Accept visitor
                currItem.Accept(visitor)

            End If

        Next

    End Sub


    ''' <summary>
    ''' Updates visitor.VisitorTotalCount on start of a visitor iteration (this variable should be locked during this process)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetVisitorTotalCount(ByRef visitor As IVisitor, ByVal nodes As IOutlineNodeCollection)

        Dim currNode As IOutlineNode

        With visitor
            For Each currNode In nodes

                ' Every node at every depth is counted, qualified or not. For example, 2 roots
                ' with 3 children each give 8.
                .VisitorTotalCount = .VisitorTotalCount + 1

                ' OK, make the same call with child nodes
                If Not currNode.Nodes Is Nothing AndAlso currNode.Nodes.Count > 0 Then

                    Me.SetVisitorTotalCount(visitor, currNode.Nodes)

                End If

            Next
        End With

    End Sub

#End Region

    ' <summary>
    ' Check node and child nodes
    ' </summary>
    ' <remarks></remarks>
    Public Sub CheckAll() Implements IOutlineNodeCollection.CheckAll

        Dim childNode As IOutlineNode

        For Each childNode In Me

            childNode.CheckAll()

        Next

    End Sub

    ' <summary>
    ' Uncheck node and child nodes
    ' </summary>
    ' <remarks></remarks>
    Public Sub UnCheckAll() Implements IOutlineNodeCollection.UnCheckAll

        Dim childNode As IOutlineNode

        For Each childNode In Me

            childNode.UnCheckAll()

        Next

    End Sub

    ' <summary>
    ' Create new outline from checked nodes
    ' </summary>
    ' <remarks></remarks>
    Public Function CreateOutlineFromCheckedNodes() As IOutlineNodeCollection Implements IOutlineNodeCollection.CreateOutlineFromCheckedNodes

        ' Create new outline
        Dim newOutline As New OutlineNodeCollection(Of OutlineNode)
        CreateOutlineFromCheckedNodesSub(Nothing, Me, newOutline, False)

        Return newOutline

    End Function

    ''' <summary>
    ''' Create new outline from checked nodes
    ''' </summary>
    ''' <remarks></remarks>
    Public Function CreateOutlineFromCheckedNodes(ByVal includeSectionParents As Boolean) As IOutlineNodeCollection Implements IOutlineNodeCollection.CreateOutlineFromCheckedNodes

        ' Create new outline
        Dim newOutline As New OutlineNodeCollection(Of OutlineNode)
        CreateOutlineFromCheckedNodesSub(Nothing, Me, newOutline, includeSectionParents)

        Return newOutline

    End Function

    ' <summary>
    ' Create new outline from checked nodes
    ' </summary>
    ' <remarks></remarks>
    Private Sub CreateOutlineFromCheckedNodesSub(ByVal currParent As IOutlineNode, ByVal sourceOutlineNodes As IOutlineNodeCollection, ByVal newOutline As IOutlineNodeCollection, Optional ByVal includeSectionParents As Boolean = False)

        Dim addNode As Boolean
        Dim newNode As OutlineNode
        Dim childNode As IOutlineNode
        Dim currNode As IOutlineNode
        Dim pos As Integer

        ' Any exception ends the copy silently, and the caller receives whatever nodes were
        ' added up to that point.
        Try

            ' Unchecked or unqualified nodes are not copied, but their subtrees are still
            ' searched. Checked descendants attach to the nearest copied ancestor, or to the
            ' top level of the new outline.
            For Each childNode In sourceOutlineNodes

                addNode = False

                If childNode.Checked AndAlso childNode.IsQualified = True Then

                    ' For all included child nodes
                    addNode = True

                ElseIf includeSectionParents AndAlso childNode.DataItemType IsNot Nothing AndAlso childNode.DataItemType.Name = "SectionItem" Then

                    ' Included only if it is a section parent
                    addNode = True

                End If

                If addNode Then

                    ' Copy node
                    newNode = New OutlineNode(childNode.ID, childNode.Title, childNode.DataGroup, childNode.DataItemType)
                    newNode.CleanTitle = childNode.CleanTitle
                    newNode.OutlineNumber = childNode.OutlineNumber

                    If TypeOf childNode Is OutlineNode Then

                        With CType(childNode, OutlineNode)
                            ' An existing cached data item is reused. Otherwise it is fetched
                            ' once, so the copy carries its data item along with it.
                            If Not .CachedDataItem Is Nothing Then
                                newNode.CachedDataItem = .CachedDataItem
                            Else
                                newNode.CachedDataItem = childNode.GetDataItem
                            End If

                        End With
                    Else
                        newNode.CachedDataItem = childNode.GetDataItem
                    End If

                    ' Add node to current structure
                    If Not currParent Is Nothing Then

                        currParent.Nodes.Add(newNode)
                        ' Nested copies get both a place in the parent's Nodes and a Parent
                        ' reference. Top-level copies are left without a Parent.
                        newNode.Parent = currParent

                    Else

                        newOutline.Add(newNode)

                    End If

                    ' Recurse to add children
                    CreateOutlineFromCheckedNodesSub(newNode, childNode.Nodes, newOutline, False)

                Else

                    ' Continue checking for child nodes
                    CreateOutlineFromCheckedNodesSub(currParent, childNode.Nodes, newOutline, False)

                End If

            Next

            ' Remove any TOC items without child items
            If includeSectionParents Then
                ' This runs only on the outermost call and walks backwards, so removing an
                ' entry does not shift the items still to be checked. For example, with 4
                ' entries it checks index 3 down to 0.
                For pos = newOutline.Count - 1 To 0 Step -1

                    currNode = newOutline.Item(pos)

                    If currNode.DataItemType IsNot Nothing AndAlso currNode.DataItemType.Name = "SectionItem" AndAlso _
                       (currNode.Nodes Is Nothing OrElse currNode.Nodes.Count = 0) Then

                        newOutline.Remove(currNode)

                    End If

                Next

            End If


        Catch
            ' Do Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Create a copy of a collection containing the nodes of a RelationNode 
    ''' </summary>
    ''' <returns></returns>
    Public Function CopyAsOutlineNodeCollection() As OutlineNodeCollection(Of OutlineNode)

        ' Create new outline
        Dim newOutline As New OutlineNodeCollection(Of OutlineNode)
        CopyAsOutlineNodeCollectionSub(Nothing, Me, newOutline)

        Return newOutline

    End Function

    ''' <summary>
    ''' Create a copy of the OutlineNodeCollection
    ''' </summary>
    ''' <param name="currParent"></param>
    ''' <param name="sourceOutlineNodes"></param>
    ''' <param name="newOutline"></param>
    ''' <remarks></remarks>
    Private Overloads Sub CopyAsOutlineNodeCollectionSub(ByVal currParent As IOutlineNode, _
        ByVal sourceOutlineNodes As IOutlineNodeCollection, ByVal newOutline As IOutlineNodeCollection)

        Dim newNode As OutlineNode
        Dim childNode As IOutlineNode

        Try

            For Each childNode In sourceOutlineNodes

                ' Copy node
                newNode = New OutlineNode(childNode.ID, childNode.Title, childNode.DataGroup, childNode.DataItemType)
                newNode.CleanTitle = childNode.CleanTitle
                newNode.Checked = childNode.Checked
                newNode.OutlineNumber = childNode.OutlineNumber

                If TypeOf childNode Is OutlineNode Then

                    With CType(childNode, OutlineNode)
                        If Not .CachedDataItem Is Nothing Then
                            newNode.CachedDataItem = .CachedDataItem
                        Else
                            newNode.CachedDataItem = childNode.GetDataItem
                        End If

                    End With
                Else
                    newNode.CachedDataItem = childNode.GetDataItem
                End If

                ' Add node to current structure
                If Not currParent Is Nothing Then

                    currParent.Nodes.Add(newNode)
                    newNode.Parent = currParent

                Else

                    newOutline.Add(newNode)

                End If

                ' Recurse to add children
                CopyAsOutlineNodeCollectionSub(newNode, childNode.Nodes, newOutline)

            Next

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Assign OutlineNumber properties to nodes in this collection
    ''' </summary>
    ''' <param name="baseOutlineNumber"></param>
    ''' <param name="startNode"></param>
    ''' <remarks></remarks>
    Public Overloads Sub ApplyOutlineNumbers(ByVal baseOutlineNumber As String, Optional ByVal startNode As IOutlineNode = Nothing) Implements IOutlineNodeCollection.ApplyOutlineNumbers

        Dim currNode As IOutlineNode
        Dim currIndent As Integer
        Dim writeOutlineNumber As Boolean
        Dim processNode As Boolean
        Dim nodeFound As Boolean

        Try

            If startNode Is Nothing Then

                nodeFound = True

            End If

            If baseOutlineNumber IsNot Nothing AndAlso baseOutlineNumber <> "" Then

                ' Sanitize outline number
                If baseOutlineNumber.EndsWith(".0") Then

                    ' A trailing ".0" marks a top-level number, so it is cut before children
                    ' are numbered. For example, "3.0" becomes "3" and its topics become
                    ' "3.1", "3.2" and so on.
                    baseOutlineNumber = baseOutlineNumber.Substring(0, baseOutlineNumber.Length - 2)

                End If

                currIndent = 0

                For Each currNode In Me

                    processNode = False

                    ' Nodes that are neither qualified nor section items are passed over
                    ' together with their whole subtree.
                    If currNode.IsQualified Then
                        processNode = True
                    ElseIf Not currNode.DataItemType Is Nothing AndAlso currNode.DataItemType.Name = "SectionItem" Then
                        processNode = True
                    End If

                    If processNode = True Then

                        ' Without a start node every processed node is numbered. With a start
                        ' node, nodes before it keep their stored numbers but still advance
                        ' currIndent, so the start node gets its correct position.
                        writeOutlineNumber = startNode Is Nothing

                        If Not nodeFound Then

                            If currNode Is startNode Then

                                nodeFound = True

                            End If

                        End If

                        ' Topic ?
                        If currNode.DataItemType IsNot Nothing AndAlso currNode.DataItemType.Name = "TopicItem" Then

                            currIndent = currIndent + 1

                            ' Set visible outline number unless a start node is provided and we haven't found this node yet
                            If nodeFound AndAlso currNode.OutlineNumber <> baseOutlineNumber & "." & currIndent Then
                                writeOutlineNumber = True
                            End If

                            If writeOutlineNumber Then

                                ' Set outline number
                                currNode.OutlineNumber = baseOutlineNumber & "." & currIndent

                                ' Apply number
                                currNode.Title = currNode.OutlineNumber & " " & currNode.CleanTitle

                            End If

                        End If

                        ' Call recursive method
                        If writeOutlineNumber AndAlso currNode.Nodes IsNot Nothing AndAlso currNode.Nodes.Count > 0 Then

                            ' The child call passes no start node, so every qualifying
                            ' descendant of a renumbered topic is renumbered.
                            currNode.Nodes.ApplyOutlineNumbers(currNode.OutlineNumber)

                        End If

                    End If

                Next

            Else

                Dim currSectionItem As Renvetro.Data.Sections.SectionItem

                currIndent = 0

                For Each currNode In Me

                    processNode = False

                    If currNode.IsQualified Then
                        processNode = True
                    ElseIf Not currNode.DataItemType Is Nothing AndAlso currNode.DataItemType.Name = "SectionItem" Then
                        processNode = True
                    End If

                    If processNode = True Then

                        If Not nodeFound Then

                            If currNode Is startNode Then

                                nodeFound = True

                            End If

                        End If

                        writeOutlineNumber = nodeFound

                        ' Hide outline numbers for section?
                        If Not currNode.Parent Is Nothing AndAlso currNode.Parent.DataItemType IsNot Nothing AndAlso currNode.Parent.DataItemType.Name = "SectionItem" Then

                            currSectionItem = CType(currNode.Parent.GetDataItem, Renvetro.Data.Sections.SectionItem)

                            If currSectionItem.Numbering Is Nothing Then
                                writeOutlineNumber = False
                            Else
                                writeOutlineNumber = currSectionItem.Numbering.Visible
                                ' Adjust outline numbers 
                                If Not currNode.Nodes Is Nothing Then
                                    ' Nested sections with visible numbering restart their own
                                    ' numbering from the top level.
                                    ApplyOutlineNumberHack(currNode.Nodes)
                                End If
                            End If

                        End If

                        ' Set title
                        If (writeOutlineNumber = True OrElse Not nodeFound) AndAlso currNode.DataItemType IsNot Nothing AndAlso currNode.DataItemType.Name = "TopicItem" Then

                            ' In this branch the counter only advances for topics that
                            ' actually get a number or come before the start node. Hidden
                            ' topics in a section after the start node do not use up a position.
                            currIndent = currIndent + 1

                            ' Set visible outline number unless a start node is provided and we haven't found this node yet
                            If nodeFound AndAlso currNode.OutlineNumber <> baseOutlineNumber & "." & currIndent Then
                                writeOutlineNumber = True
                            End If

                            If writeOutlineNumber Then

                                ' Set outline number
                                currNode.OutlineNumber = currIndent & ".0"

                                ' Apply number
                                currNode.Title = currNode.OutlineNumber & " " & currNode.CleanTitle

                            End If

                        End If

                        ' Call recursive method
                        If writeOutlineNumber AndAlso currNode.Nodes IsNot Nothing AndAlso currNode.Nodes.Count > 0 Then

                            ' Get all child items
                            currNode.Nodes.ApplyOutlineNumbers(currNode.OutlineNumber)

                        End If

                    End If

                Next

            End If

        Catch

        End Try

    End Sub

    Private Sub ApplyOutlineNumberHack(ByVal nodes As IOutlineNodeCollection)

        Dim childNode As IOutlineNode
        Dim currSectionItem As Renvetro.Data.Sections.SectionItem

        Try

            For Each childNode In nodes

                ' A section item with visible numbering has its children numbered from scratch
                ' as "1.0", "2.0" and so on, independent of the enclosing numbers. Any other
                ' node is only searched further down.
                If childNode.DataItemType IsNot Nothing AndAlso childNode.DataItemType.Name = "SectionItem" Then

                    currSectionItem = CType(childNode.GetDataItem, Renvetro.Data.Sections.SectionItem)

                    If currSectionItem.Numbering IsNot Nothing AndAlso currSectionItem.Numbering.Visible Then

                        childNode.Nodes.ApplyOutlineNumbers("")

                    End If

                Else

                    If childNode.Nodes IsNot Nothing AndAlso childNode.Nodes.Count > 0 Then

                        ApplyOutlineNumberHack(childNode.Nodes)


                    End If

                End If


            Next

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Assign OutlineNumber properties to nodes in this collection
    ''' </summary>
    ''' <param name="startNode"></param>
    ''' <remarks></remarks>
    Public Overloads Sub ApplyOutlineNumbers(ByVal startNode As IOutlineNode) Implements IOutlineNodeCollection.ApplyOutlineNumbers

        Dim baseOutlineNumber As String

        Try

            ' Get outline number for parent of this node (then we know how to sequence)
            baseOutlineNumber = ""

            ' A start node without a parent gets an empty base, so it and its siblings are
            ' numbered in the top-level "n.0" form.
            If Not startNode.Parent Is Nothing Then

                baseOutlineNumber = startNode.Parent.OutlineNumber

            End If

            Me.ApplyOutlineNumbers(baseOutlineNumber, startNode)

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Removes the OutlineNumber property on nodes in this collection 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveOutlineNumbers() Implements IOutlineNodeCollection.RemoveOutlineNumbers

        Dim currNode As IOutlineNode

        For Each currNode In Me

            currNode.Title = currNode.CleanTitle

            ' The title is reset for every node, including section items. Children of section
            ' items are not visited, so they keep any number prefix in their titles.
            If Not currNode.Nodes Is Nothing AndAlso currNode.Nodes.Count > 0 AndAlso (currNode.DataItemType Is Nothing OrElse currNode.DataItemType.Name <> "SectionItem") Then

                currNode.Nodes.RemoveOutlineNumbers()

            End If

        Next

    End Sub


    Public Overloads Sub ApplyOutlineNumbers() Implements IOutlineNodeCollection.ApplyOutlineNumbers

        ' Default call
        Me.ApplyOutlineNumbers("", Nothing)

    End Sub

#End Region

#Region "IDisposable Support..."

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' The flag is set first, so a second Dispose call returns immediately, even if
            ' disposing the factory fails.
            Me.disposedValue = True
            If disposing Then

                Try

                    ' Remove registration with Communication Facility
                    If Not Factory Is Nothing Then
                        ' The factory is disposed only on an explicit Dispose. Exceptions it
                        ' throws are swallowed.
                        Factory.Dispose()
                    End If

                Catch

                End Try

            End If

        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Sub Dispose() Implements IOutlineNodeCollection.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Serializing..."

    ''' <summary>
    ''' Serializes the collection
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Serialize() As String Implements IOutlineNodeCollection.Serialize

        ' Serialize to a stream
        Dim ms As Stream = New MemoryStream(1024)
        Me.Serialize(ms)

        ' Load stream
        ms.Position = 0

        ' Read to string
        Dim sr As StreamReader = New StreamReader(ms)
        Dim output As String

        output = sr.ReadToEnd
        ' Replace removes every XML declaration in the output, both with and without the
        ' encoding attribute, wherever it occurs in the string.
        output = output.Replace("<?xml version=""1.0""?>", "")

        Return output.Replace("<?xml version=""1.0"" encoding=""utf-8""?>", "")


    End Function

    ''' <summary>
    ''' Serializes the collection to the stream
    ''' </summary>
    ''' <param name="stream"></param>
    ''' <remarks></remarks>
    Sub Serialize(ByRef stream As System.IO.Stream) Implements IOutlineNodeCollection.Serialize

        ' Declare variables
        Dim sw As New StreamWriter(stream)
        ' The writer is only flushed, never disposed, because disposing a StreamWriter also
        ' closes the underlying stream, which Serialize() still reads back afterwards.
        Dim ItemsList As IOutlineNodeCollection

        ' Start document
        sw.Write("<Nodes")

        ' Add unique key
        If Not Me.ID Is Nothing AndAlso Me.ID <> "" Then
            sw.Write(" ID=" & Chr(34) & Me.ID & Chr(34))
        End If

        sw.Write(">")
        ' Flush before the nodes are written, because each node serializes straight into the
        ' same stream. Anything still in the writer's buffer would otherwise land after the
        ' node XML instead of before it.
        sw.Flush()

        ' For TreeView structures (OutlineTreeNode) we need to convert to OutlineNodeCollection
        Dim testNode As T = Activator.CreateInstance(Of T)()
        Dim openNode As IOutlineNode

        ' This is an exact type comparison, so only T = OutlineTreeNode is converted.
        ' Subclasses of OutlineTreeNode are serialized directly.
        If testNode.GetType Is GetType(OutlineTreeNode) Then

            ItemsList = Me.CopyAsOutlineNodeCollection

        Else

            ItemsList = Me

        End If

        ' Add nodes
        Try

            ' An exception from a node ends writing of the remaining nodes, but the closing
            ' tag is still written below.
            For Each openNode In ItemsList
                openNode.Serialize(stream)
            Next

        Catch ex As Exception

        End Try

        ' Close nodes
        sw.Write("</Nodes>")

        sw.Flush()

    End Sub

#End Region

#Region "Variable Implementations..."

    Private _parent As T

#End Region

#Region "Public variables..."
    Public uniqueId As String
#End Region

#Region "Private variables & constants..."
    Private _ID As String
    ' Class module variables
    Private _factory As IOutlineFactory
    ''' <summary>
    ''' Auto refresh is on from construction, so fact and relation notifications refresh the
    ''' collection until it is switched off.
    ''' </summary>
    Private _useAutoRefresh As Boolean = True
#End Region

#Region "Abstract methods..."
    Public MustOverride ReadOnly Property Count() As Integer Implements ICollection.Count
    Public MustOverride ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
    Public MustOverride ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
    Public MustOverride Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator

    ' <summary>
    ' Add object to the collection
    ' </summary>
    ' <remarks></remarks>
    Public MustOverride Sub Add(ByVal item As T)

    ' <summary>
    ' Returns true if collection contains object with key
    ' </summary>
    ' <remarks></remarks>
    Public MustOverride Function Contains(ByVal key As String) As Boolean

    ' <summary>
    ' Removes object from collection
    ' </summary>
    ' <remarks></remarks>
    Public MustOverride Sub Remove(ByVal item As T)

    ' <summary>
    ' Clears all objects from collection
    ' </summary>
    ' <remarks></remarks>
    Public MustOverride Sub Clear() Implements IOutlineNodeCollection.Clear

    ' <summary>
    ' Return object by index
    ' </summary>
    ' <remarks></remarks>
    Default Public MustOverride Overloads Property Item(ByVal index As Integer) As T

    ''' <summary>
    ''' Return object by Unique key
    ''' </summary>
    ''' <remarks></remarks>
    Default Public MustOverride Overloads Property Item(ByVal key As String) As T

    ''' <summary>
    ''' Return object by Unique key and GroupID
    ''' </summary>
    ''' <remarks></remarks>
    Default Public MustOverride Overloads Property Item(ByVal key As String, ByVal groupID As String) As T

    ''' <summary>
    ''' True if the collection is sorted by title
    ''' </summary>
    ''' <remarks></remarks>
    Public MustOverride Property IsSortedByTitle() As Boolean Implements IOutlineNodeCollection.IsSortedByTitle

#End Region

End Class
