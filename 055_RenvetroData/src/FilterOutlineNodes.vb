''' <summary>
''' Keeps a filtered copy of an outline node collection for binding: the source stays in
''' _internalOutlineNodes, and the nodes accepted by Filter are copied into _outlineNodes, which is
''' exposed as OutlineNodes. The copy is rebuilt whenever the source raises ListChanged for reset,
''' add or delete, and after its AfterRefresh event, while AfterRefreshOptimized adjusts it for a
''' single node. Sorting set on the filtered copy is pushed back to the source.
''' </summary>
Public Class FilterOutlineNodes

    ' DataBinding ...
    Dim _outlineNodes As New OutlineNodeCollection(Of OutlineNode)
    ''' <summary>
    ''' Declared WithEvents so the Handles clause on _internalOutlineNodes_ListChanged attaches to
    ''' whatever collection the constructor assigns.
    ''' </summary>
    Dim WithEvents _internalOutlineNodes As OutlineNodeCollection(Of OutlineNode)

    ''' <summary>
    ''' Replacing Filter does not rebuild the copy; the new filter takes effect on the next source
    ''' change or refresh.
    ''' </summary>
    Public Filter As FilterDelegate
    Public Delegate Function FilterDelegate(ByVal node As OutlineNode) As Boolean

    Sub New(ByVal outlineNodes As OutlineNodeCollection(Of OutlineNode))

        _internalOutlineNodes = outlineNodes

        ' Filter must be set before the first build, since BuildFilteredNodes invokes it for every
        ' node.
        Filter = AddressOf FilterByIsQualified
        BuildFilteredNodes(_outlineNodes, _internalOutlineNodes)

        AddHandler _outlineNodes.PropertyChanged, AddressOf Me.NotifyPropertyChanged
        AddHandler _internalOutlineNodes.AfterRefresh, AddressOf Me.NotifyAfterRefresh
        AddHandler _internalOutlineNodes.AfterRefreshOptimized, AddressOf Me.NotifyAfterRefreshOptimized

    End Sub

    Sub New(ByVal outlineNodes As OutlineNodeCollection(Of OutlineNode), ByVal id As String)

        Me.New(outlineNodes)
        Me.ID = id

    End Sub

    Private _id As String
    Public Property ID() As String
        Set(ByVal Value As String)
            _id = Value
        End Set
        Get
            Return _id
        End Get
    End Property

    ''' <summary>
    ''' Only IsSortedByTitle is forwarded to the source; other property names are ignored.
    ''' </summary>
    Protected Sub NotifyPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)

        Select Case e.PropertyName

            Case "IsSortedByTitle"

                _internalOutlineNodes.IsSortedByTitle = _outlineNodes.IsSortedByTitle

        End Select

    End Sub

    Public Function FilterByIsQualified(ByVal node As OutlineNode) As Boolean

        Return node.IsQualified

    End Function

    Public Property OutlineNodes() As OutlineNodeCollection(Of OutlineNode)

        Get
            Return _outlineNodes
        End Get
        Set(ByVal Value As OutlineNodeCollection(Of OutlineNode))
            ' The subscription moves with the collection, so a replaced collection no longer
            ' forwards sort changes; the new collection is not refilled here.
            If _outlineNodes IsNot Nothing Then RemoveHandler _outlineNodes.PropertyChanged, AddressOf Me.NotifyPropertyChanged
            _outlineNodes = Value
            If _outlineNodes IsNot Nothing Then AddHandler _outlineNodes.PropertyChanged, AddressOf Me.NotifyPropertyChanged
        End Set

    End Property

    ''' <summary>
    ''' Clears the target and re-adds the accepted nodes in source order, with ListChanged
    ''' suppressed during the fill and re-enabled at the end whatever its state was on entry.
    ''' </summary>
    Private Sub BuildFilteredNodes(ByVal targetNodes As OutlineNodeCollection(Of OutlineNode), ByVal internalNodes As OutlineNodeCollection(Of OutlineNode))

        targetNodes.ListChangedEventEnabled = False

        targetNodes.Clear()
        For Each node As OutlineNode In internalNodes
            If Me.Filter.Invoke(node) = True Then targetNodes.Add(node)
        Next

        targetNodes.ListChangedEventEnabled = True

    End Sub

    Private _includeIsQualifiedOnly As Boolean = True
    Public Property IncludeIsQualifiedOnly() As Boolean

        Get
            Return _includeIsQualifiedOnly
        End Get
        Set(ByVal Value As Boolean)
            _includeIsQualifiedOnly = Value
        End Set

    End Property

    Private Sub _internalOutlineNodes_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles _internalOutlineNodes.ListChanged

        ' Other change types, such as ItemChanged, leave the copy as it is.
        Select Case e.ListChangedType

            Case System.ComponentModel.ListChangedType.Reset, _
                 System.ComponentModel.ListChangedType.ItemAdded, _
                 System.ComponentModel.ListChangedType.ItemDeleted

                _outlineNodes.ListChangedEventEnabled = False
                BuildFilteredNodes(_outlineNodes, _internalOutlineNodes)
                _outlineNodes.ListChangedEventEnabled = True

        End Select

    End Sub

    Public Sub NotifyAfterRefresh(ByVal sender As Object)

        ' Create _outlineNodes every time all Nodes are refreshed.
        _outlineNodes.ListChangedEventEnabled = False
        BuildFilteredNodes(_outlineNodes, _internalOutlineNodes)
        _outlineNodes.ListChangedEventEnabled = True

    End Sub

    Public Sub NotifyAfterRefreshOptimized(ByVal sender As Object, ByVal node As IOutlineNode)

        Dim _node As OutlineNode = CType(node, OutlineNode)
        ' Looked up by node ID and data group ID. The decision below uses IsQualified directly
        ' rather than Filter: a qualified node missing from the copy triggers a full rebuild,
        ' which keeps source order, and an unqualified node present in the copy is removed.
        Dim externalnode As OutlineNode = _outlineNodes.Item(_node.ID, _node.DataGroup.ID)

        _outlineNodes.ListChangedEventEnabled = False
        If _node.IsQualified Then ' we want to add item
            If externalnode Is Nothing Then
                BuildFilteredNodes(_outlineNodes, _internalOutlineNodes)
            End If
        Else ' we want to remove the item
            If externalnode IsNot Nothing Then
                _outlineNodes.Remove(_node)
            End If
        End If
        _outlineNodes.ListChangedEventEnabled = True

    End Sub

End Class
