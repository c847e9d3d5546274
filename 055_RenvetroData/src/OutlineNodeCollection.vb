' Two collections of outline nodes share one base class but keep their nodes in different places.
' OutlineNodeCollection holds its nodes in a private BindingList subclass so grid controls can
' bind to it. It relays the inner list's change events through its own ListChanged, which
' ListChangedEventEnabled can silence, and passes every IBindingList member through to that inner
' list. OutlineTreeNodeCollection wraps a Windows Forms TreeNodeCollection, so anything added or
' removed through it shows up in the tree at once. Both look nodes up by ID alone or by ID and
' data group, scanning the nodes one by one where no index exists.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports Renvetro.Data.Sections
Imports Renvetro.Fact
Imports System.Windows.Forms

''' <summary>
''' A bindable node list. Items live only in _internalTreeNodes, and both the IList and IBindingList
''' members here read and write that list, so grid bindings and code calls always see the same
''' nodes.
''' </summary>
<CLSCompliant(True)> _
Public Class OutlineNodeCollection(Of T As OutlineNode)
    Inherits OutlineNodeCollectionBase(Of T)
    Implements IBindingList
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Contains <code>OutlineNode</code>s referenced by this collection
    ''' </summary>
    ''' <remarks>
    ''' According to MSDN <href>http://msdn.microsoft.com/en-us/library/ms404802.aspx</href>, you should use BindingList instead of ObservableCollection 
    ''' when binging to grid controls
    ''' </remarks>
    Private WithEvents _internalTreeNodes As New OutlineNodeKeyedCollection(Of T)

    ''' <summary>
    ''' Creates new object of the <code>OutlineNodeCollection</code> class
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates new object of the <code>OutlineNodeCollection</code> class with specified ID. 
    ''' </summary>
    ''' <param name="ID">The <code>ID</code> of the collection</param>
    Public Sub New(ByVal ID As String)
        Me.New()
        ' ID is set after the parameterless constructor has run, and that constructor leaves the
        ' field initializers, including the inner list, already in place.
        Me.ID = ID
    End Sub

    ''' <summary>
    ''' Creates new object of the <code>OutlineNodeCollection</code> class with specified parent <code>TreeNode</code>. 
    ''' </summary>
    ''' <param name="parent">The <code>TreeNode</code> which acts as the parent of the tree nodes that belongs to this collection</param>
    Public Sub New(ByVal parent As T)

    End Sub

    ''' <summary>
    ''' Raised by the IsSortedByTitle and ListChangedEventEnabled setters on every assignment, even
    ''' when the value does not change.
    ''' </summary>
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub
    ''' <summary>
    ''' Add a node to this collection
    ''' </summary>
    ''' <param name="item">The tree node to add</param>
    Public Overrides Sub Add(ByVal item As T)
        ' The inner BindingList raises ItemAdded, which the handler below relays, so bound
        ' controls hear of the new node unless list events are switched off.
        _internalTreeNodes.Add(item)
    End Sub
    ''' <summary>
    ''' Removes a tree node from this collection
    ''' </summary>
    ''' <param name="item">The tree node to remove</param>
    Public Overrides Sub Remove(ByVal item As T)
        _internalTreeNodes.Remove(item)
    End Sub
    ''' <summary>
    ''' Returns the item at specified index within this collection. Throws exception if 
    ''' index is out of range
    ''' </summary>
    ''' <param name="index">Index of the desired item</param>
    ''' <value>Replaces the item at specified index with the new one</value>
    ''' <returns>The item at specified index within this collection</returns>
    Public Overrides Property Item(ByVal index As Integer) As T
        Get
            ' An index outside 0 to Count - 1 makes the inner list throw
            ' ArgumentOutOfRangeException.
            Return _internalTreeNodes(index)
        End Get
        Set(ByVal value As T)
            ' Replacing a node by index makes the inner BindingList raise ItemChanged, which is
            ' relayed like any other list change.
            _internalTreeNodes(index) = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the item associated with specified key within this collection. Throws exception if 
    ''' key is not found
    ''' </summary>
    ''' <param name="key">Key of the desired item</param>
    ''' <value>Not implemented</value>
    ''' <returns>The item associated with specified key within this collection</returns>
    Public Overrides Property Item(ByVal key As String) As T
        Get
            ' A linear scan over the inner list that compares IDs. The first match wins, so with
            ' duplicate IDs the earlier node is returned, and an unknown key returns Nothing
            ' rather than throwing.
            For Each node As T In Me
                If node.ID = key Then
                    Return node
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As T)
            Throw New InvalidOperationException("Not implemented")
        End Set
    End Property
    Public Overrides Property Item(ByVal key As String, ByVal groupID As String) As T
        Get
            ' Matches on both ID and data group, so two nodes that share an ID in different groups
            ' can be told apart.
            Return _internalTreeNodes.GetItem(key, groupID)
        End Get
        Set(ByVal value As T)
            Throw New InvalidOperationException("Not implemented")
        End Set
    End Property

    ''' <summary>
    ''' Checks if this collection contains an item associated with specified key
    ''' </summary>
    ''' <param name="key">Key of the item to check</param>
    ''' <returns>TRUE if the collection contains an item associated with specified key</returns>
    Public Overrides Function Contains(ByVal key As String) As Boolean
        ' The same linear ID scan as the key indexer, so its cost grows with Count. Nodes are
        ' found by ID, not by reference.
        For Each item As T In Me
            If item.ID = key Then
                Return True
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' Total number of nodes within this collection 
    ''' </summary>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return _internalTreeNodes.Count
        End Get
    End Property
    Public Overrides Sub Clear() Implements System.Collections.IList.Clear
        _internalTreeNodes.Clear()
    End Sub
    Public Overrides Function GetEnumerator() As System.Collections.IEnumerator
        ' Enumerates the inner list directly, so For Each over this collection walks the nodes in
        ' their current, possibly sorted, order.
        Return _internalTreeNodes.GetEnumerator()
    End Function
    Public Overrides ReadOnly Property IsSynchronized() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property SyncRoot() As Object
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Every change from the inner list goes through OnListChanged, so the ListChangedEventEnabled
    ''' gate applies and listeners see this collection, not the inner list, as the sender.
    ''' </summary>
    Private Sub _internalTreeNodes_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles _internalTreeNodes.ListChanged
        OnListChanged(e)
    End Sub

    Private _isSortedByTitle As Boolean = False
    ''' <summary>
    ''' Setting True sorts at once by Title. Setting False only clears the flag: the current order
    ''' stays and RemoveSort is not called.
    ''' </summary>
    Public Overrides Property IsSortedByTitle() As Boolean
        Get
            Return _isSortedByTitle
        End Get
        Set(ByVal value As Boolean)
            _isSortedByTitle = value
            If _isSortedByTitle Then
                ApplySort()
            End If
            OnPropertyChanged("IsSortedByTitle")
        End Set
    End Property

    Public Overrides Sub NotifyFactChanged(ByVal sender As Object, ByVal e As Global.Renvetro.Fact.FactChangedEventArgs)
        MyBase.NotifyFactChanged(sender, e)
    End Sub

    ''' <summary>
    ''' While this is False no ListChanged events leave the collection. Turning it back on raises a
    ''' single Reset so bound controls reload everything at once. For example, 50 adds made while it
    ''' is off produce no events, and re-enabling produces one Reset. Turning it off raises nothing.
    ''' </summary>
    Private _listChangedEventEnabled As Boolean = True
    Public Property ListChangedEventEnabled() As Boolean
        Get
            Return _listChangedEventEnabled
        End Get
        Set(ByVal value As Boolean)
            _listChangedEventEnabled = value
            If _listChangedEventEnabled Then
                OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
            End If
            OnPropertyChanged("ListChangedEventEnabled")
        End Set
    End Property

    Private Overloads Sub ApplySort()
        ' Looks up OutlineNode's browsable Title descriptor and sorts through the IBindingList
        ' path, which ends in the inner list's ApplySortCore. That method reads prop.Name, so
        ' Title has to be found among the browsable properties.
        DirectCast(Me, IBindingList).ApplySort(TypeDescriptor.GetProperties(GetType(OutlineNode), New Attribute() {New BrowsableAttribute(True)}).Item("Title"), ListSortDirection.Ascending)
    End Sub

    Public Overrides Sub OnEndUpdate(ByVal sender As Object)
        MyBase.OnEndUpdate(sender)
    End Sub

    ''' <summary>
    ''' The single gate for outgoing list events; both relayed inner changes and the Reset from
    ''' re-enabling pass through here.
    ''' </summary>
    Protected Overridable Sub OnListChanged(ByVal ev As System.ComponentModel.ListChangedEventArgs)
        If _listChangedEventEnabled Then
            RaiseEvent ListChanged(Me, ev)
        End If
    End Sub

    ''' <summary>
    ''' A BindingList that adds lookup by ID and group and supports sorting by Title only. Its own
    ''' ListChanged feeds the outer collection through the WithEvents handler.
    ''' </summary>
    Private Class OutlineNodeKeyedCollection(Of T2 As OutlineNode)
        Inherits BindingList(Of T2)

        ''' <summary>
        ''' The condition uses And, not AndAlso, so DataGroup.ID is read for every item, not only
        ''' for items whose ID matches. The first match is returned, or Nothing if none matches.
        ''' </summary>
        Public Function GetItem(ByVal key As String, ByVal groupID As String) As T2
            For Each item As T2 In Me
                If item.ID = key And item.DataGroup.ID = groupID Then
                    Return item
                End If
            Next
            Return Nothing
        End Function
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T2)
            MyBase.InsertItem(index, item)
        End Sub
        ''' <summary>
        ''' Set by ApplySortCore when a Title sort runs and cleared by RemoveSortCore. It is what
        ''' IsSorted reports.
        ''' </summary>
        Dim _isSorted As Boolean = False
        Protected Overrides ReadOnly Property IsSortedCore() As Boolean
            Get
                Return _isSorted
            End Get
        End Property
        ''' <summary>
        ''' Reports the Title descriptor whether or not a sort has been applied. Any failure during
        ''' the lookup yields Nothing instead of an exception.
        ''' </summary>
        Protected Overrides ReadOnly Property SortPropertyCore() As System.ComponentModel.PropertyDescriptor
            Get
                Try
                    Return System.ComponentModel.TypeDescriptor.GetProperties(GetType(OutlineNode), New Attribute() {New BrowsableAttribute(True)}).Item("Title")
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property
        Protected Overrides ReadOnly Property SortDirectionCore() As System.ComponentModel.ListSortDirection
            Get
                Return ListSortDirection.Ascending
            End Get
        End Property
        ''' <summary>
        ''' Only a Title sort does anything; any other property is ignored and _isSorted stays as it
        ''' was. The requested direction is ignored and the order is always ascending. The sort
        ''' works in place on the backing List(Of T2), which is what Items holds for a BindingList
        ''' made with its parameterless constructor, so no per-item events fire. One Reset is raised
        ''' instead. For example, titles b, a, c become a, b, c with a single Reset. Later adds are
        ''' appended at the end, so the order holds only until the next insert.
        ''' </summary>
        Protected Overrides Sub ApplySortCore(ByVal prop As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection)
            If prop.Name = "Title" Then
                CType(Me.Items, System.Collections.Generic.List(Of T2)).Sort(New TitlePropertyComparer)
                _isSorted = True
                OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
            End If
        End Sub

        ''' <summary>
        ''' Only clears the flag; the nodes keep their sorted order.
        ''' </summary>
        Protected Overrides Sub RemoveSortCore()
            _isSorted = False
        End Sub

        Protected Overrides ReadOnly Property SupportsSortingCore() As Boolean
            Get
                Return True
            End Get
        End Property
        Private Class TitlePropertyComparer
            Inherits Comparer(Of T2)
            Public Overrides Function Compare(ByVal x As T2, ByVal y As T2) As Integer
                ' Uses the culture-sensitive String.Compare, and a Nothing title sorts before any
                ' text.
                Return String.Compare(x.Title, y.Title)
            End Function
        End Class
    End Class
#Region "IBindingList"
    Private resetEvent As New System.ComponentModel.ListChangedEventArgs(ListChangedType.Reset, -1)
    ''' <summary>
    ''' Converts the value to T and checks by ID, so a different node with the same ID counts as
    ''' contained.
    ''' </summary>
    Private Overloads Function Contains(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains
        Dim item As T = value
        Return Me.Contains(item.ID)
    End Function

    ''' <summary>
    ''' Returns the node's position after the add. For example, adding to a list of 3 returns 3. If
    ''' the same node was already in the list, IndexOf finds the earlier copy first.
    ''' </summary>
    Private Overloads Function Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
        Me.Add(DirectCast(value, T))
        Return _internalTreeNodes.IndexOf(DirectCast(value, T))
    End Function

    Overloads Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
        Return CType(_internalTreeNodes, IList).IndexOf(value)
    End Function

    ''' <summary>
    ''' Inserts straight into the inner list at the given position. The overridden Add is bypassed,
    ''' but the inner list still raises ItemAdded.
    ''' </summary>
    Private Overloads Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
        _internalTreeNodes.Insert(index, CType(value, T))
    End Sub

    Private Overloads ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
        Get
            Return CType(_internalTreeNodes, IList).IsFixedSize
        End Get
    End Property

    Private Overloads ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
        Get
            Return CType(_internalTreeNodes, IList).IsReadOnly
        End Get
    End Property

    Private Property IList_Item(ByVal index As Integer) As Object Implements System.Collections.IList.Item
        Get
            Return CType(_internalTreeNodes, IList)(index)
        End Get
        Set(ByVal value As Object)
            CType(_internalTreeNodes, IList)(index) = CType(value, T)
        End Set
    End Property

    Private Overloads Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove
        CType(_internalTreeNodes, IList).Remove(value)
    End Sub

    Private Overloads Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
        CType(_internalTreeNodes, IList).RemoveAt(index)
    End Sub

    Private Overloads Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex
        CType(_internalTreeNodes, IBindingList).AddIndex([property])
    End Sub

    ''' <summary>
    ''' The inner BindingList decides whether and how a new node is created; this collection adds no
    ''' rules of its own.
    ''' </summary>
    Private Overloads Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
        Return CType(_internalTreeNodes, IBindingList).AddNew
    End Function

    Private ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return CType(_internalTreeNodes, IBindingList).AllowEdit
        End Get
    End Property

    Private ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
        Get
            Return CType(_internalTreeNodes, IBindingList).AllowNew
        End Get
    End Property

    Private ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
        Get
            Return CType(_internalTreeNodes, IBindingList).AllowRemove
        End Get
    End Property

    ''' <summary>
    ''' Reaches the inner ApplySortCore, so only a Title sort has any effect, and the direction
    ''' argument is ignored.
    ''' </summary>
    Private Overloads Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort
        CType(_internalTreeNodes, IBindingList).ApplySort([property], direction)
    End Sub

    ''' <summary>
    ''' The inner list does not override searching, so SupportsSearching reports False and
    ''' BindingList's default Find throws NotSupportedException.
    ''' </summary>
    Private Overloads Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find
        Return CType(_internalTreeNodes, IBindingList).Find([property], key)
    End Function

    ''' <summary>
    ''' Reflects _isSorted, so it stays True after later adds even if they broke the order.
    ''' </summary>
    Private ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
        Get
            Return CType(_internalTreeNodes, IBindingList).IsSorted
        End Get
    End Property

    Private Overloads Sub RemoveIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.RemoveIndex
        CType(_internalTreeNodes, IBindingList).RemoveIndex([property])
    End Sub

    Private Overloads Sub RemoveSort() Implements System.ComponentModel.IBindingList.RemoveSort
        CType(_internalTreeNodes, IBindingList).RemoveSort()
    End Sub

    ''' <summary>
    ''' Always Ascending, whether or not the list is sorted.
    ''' </summary>
    Private ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
        Get
            Return CType(_internalTreeNodes, IBindingList).SortDirection
        End Get
    End Property

    ''' <summary>
    ''' Always the Title descriptor, even before any sort.
    ''' </summary>
    Private ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
        Get
            Return CType(_internalTreeNodes, IBindingList).SortProperty
        End Get
    End Property

    ''' <summary>
    ''' Raised only through OnListChanged, so it is silent while ListChangedEventEnabled is False.
    ''' </summary>
    Public Event ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Implements System.ComponentModel.IBindingList.ListChanged

    Private ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
        Get
            Return CType(_internalTreeNodes, IBindingList).SupportsChangeNotification
        End Get
    End Property

    Private ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
        Get
            Return CType(_internalTreeNodes, IBindingList).SupportsSearching
        End Get
    End Property

    Private ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return CType(_internalTreeNodes, IBindingList).SupportsSorting
        End Get
    End Property
#End Region
End Class

''' <summary>
''' A view over an existing TreeNodeCollection; adds, removes and inserts go straight into the tree.
''' T needs a parameterless constructor because Insert creates the node itself.
''' </summary>
Public Class OutlineTreeNodeCollection(Of T As {OutlineTreeNode, New})
    Inherits OutlineNodeCollectionBase(Of T)

    Public Sub New(ByVal treeNodes As TreeNodeCollection, ByVal ID As String)
        Me.New(treeNodes)
        Me.ID = ID
    End Sub

    ''' <summary>
    ''' Stores the tree's collection by reference and gives this wrapper a uniqueId made from a new
    ''' GUID with its dashes removed, which leaves 32 hexadecimal characters.
    ''' </summary>
    Public Sub New(ByVal treeNodes As TreeNodeCollection)
        _internalTreeNodes = treeNodes
        uniqueId = Guid.NewGuid().ToString().Replace("-", "")
    End Sub

    Private _internalTreeNodes As TreeNodeCollection
    Public Overrides Sub Add(ByVal item As T)
        _internalTreeNodes.Add(item)
    End Sub

    Public Overrides Property Item(ByVal index As Integer) As T
        Get
            ' The TreeNode from the tree is converted to T implicitly, so a node of another type
            ' in the tree makes the conversion fail.
            Return _internalTreeNodes(index)
        End Get
        Set(ByVal value As T)
            Throw New InvalidOperationException("Not implemented")
        End Set
    End Property
    Public Overrides Property Item(ByVal key As String) As T
        Get
            ' The Windows Forms collection matches the key against each tree node's Name,
            ' case-insensitively, and returns Nothing when no node matches.
            Return _internalTreeNodes(key)
        End Get
        Set(ByVal value As T)
            Throw New InvalidOperationException("Not implemented")
        End Set
    End Property
    Public Overrides Property Item(ByVal key As String, ByVal groupID As String) As T
        Get
            ' A linear scan through the custom enumerator, matching both ID and data group. The
            ' first match is returned, or Nothing if none matches.
            For Each node As T In Me
                If node.ID = key And node.DataGroup.ID = groupID Then
                    Return node
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As T)
            Throw New InvalidOperationException("Not implemented")
        End Set
    End Property
    ''' <summary>
    ''' Tests whether specified key is present within this collection
    ''' </summary>
    ''' <param name="key">Key of the item to test</param>
    Public Overrides Function Contains(ByVal key As String) As Boolean
        ' Any exception from the key lookup is swallowed and reported as False.
        Try
            Return Not _internalTreeNodes(key) Is Nothing
        Catch
            Return False
        End Try
    End Function
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return _internalTreeNodes.Count
        End Get
    End Property
    Public Overrides ReadOnly Property IsSynchronized() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property SyncRoot() As Object
        Get
            Return Nothing
        End Get
    End Property
    Public Overrides Function GetEnumerator() As System.Collections.IEnumerator
        ' The enumerator reads the live tree collection, so nodes added or removed during
        ' enumeration change what it yields.
        Return New OutlineTreeNodeCollectionEnumerator(_internalTreeNodes)
    End Function
    Public Overrides Sub Clear()
        _internalTreeNodes.Clear()
    End Sub

    ''' <summary>
    ''' After the base class handles the change, this looks up the node with the selected node's ID
    ''' and, if it is found, makes it the selected node in its TreeView. A failed lookup is
    ''' swallowed, node stays Nothing, and the Finally block then selects nothing.
    ''' </summary>
    Friend Overrides Sub NotifyRelationNodesChanged(ByVal sender As Object, ByVal e As Global.Renvetro.Data.RelationNodesChangedEventArgs)
        Dim node As T = Nothing
        MyBase.NotifyRelationNodesChanged(sender, e)
        If Not e Is Nothing Then
            Try
                node = SelectSingleNode(e.SelectedNode.ID)
            Catch
            Finally
                If Not node Is Nothing Then
                    CType(node, TreeNode).TreeView.SelectedNode = node
                End If
            End Try
        End If
    End Sub
    Public Overrides Sub Remove(ByVal item As T)
        _internalTreeNodes.Remove(item)
    End Sub
    ''' <summary>
    ''' Builds the node itself, setting both Title and CleanTitle from the same title, and places it
    ''' among its siblings at siblingIndex. For example, 0 puts it first. The node is returned so
    ''' the caller can set anything further.
    ''' </summary>
    Public Function Insert(ByVal siblingIndex As Integer, ByVal key As String, ByVal title As String, ByVal dataGroup As DataGroupEnum) As T
        Dim item As New T
        item.ID = key
        item.Title = title
        item.CleanTitle = title
        item.DataGroup = dataGroup
        _internalTreeNodes.Insert(siblingIndex, item)
        Return item
    End Function
    ''' <summary>
    ''' Always False, and assignments are ignored, so tree-backed collections are never sorted by
    ''' this flag.
    ''' </summary>
    Public Overrides Property IsSortedByTitle() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' An index-based enumerator over the tree collection. The cursor starts at -1, so Current is
    ''' valid only after MoveNext returns True.
    ''' </summary>
    Private Class OutlineTreeNodeCollectionEnumerator
        Implements System.Collections.IEnumerator


        Private _internalTreeNodes As TreeNodeCollection

        Public Sub New(ByRef treeNodes As TreeNodeCollection)
            _internalTreeNodes = treeNodes
        End Sub

        Private cursor As Integer = -1

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return _internalTreeNodes(cursor)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' Count is read on every call, so the end moves with the live collection. For example,
            ' with Count 2, MoveNext returns True, True and then False.
            If cursor < _internalTreeNodes.Count - 1 Then
                cursor += 1
                Return True
            End If
            Return False
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            cursor = -1
        End Sub
    End Class
End Class
