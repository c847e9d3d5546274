' Presents several member groups of data items as one collection. The constructor fills an array
' with the groups named by the union, or with every group, and subscribes to each group's
' FactChanged. Index lookups walk that array adding up group counts, key lookups return the first
' group holding the key, and the nested enumerator chains the groups' own enumerators in the same
' order. Names and IDs live on the union object, and fact changes from the groups are re-raised to
' subscribers through a per-subscriber filter.
Imports Renvetro.Fact

Partial Public Class UnionDataItemCollections(Of T As {IDataItemCollection})
    Implements IDataItemCollection, IFactCollection

    Public Event FactChanged As IFactCollection.FactChangedHandler Implements IFactCollection.FactChanged
    Public Event BeforeMergeItem As IDataItemCollection.MergeItemEventHandler Implements IDataItemCollection.BeforeMergeItem

    ''' <summary>
    ''' Leaves the array and union unset; IsDirty copes with that, but Count, the lookups and
    ''' enumeration need _datagroups assigned first.
    ''' </summary>
    Friend Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Array order is lookup order: every search starts at slot 0, so when two groups hold the same
    ''' key the earlier one wins.
    ''' </summary>
    Private _datagroups() As T
    Private _dataGroupsUnion As DataGroupsUnion


    Public Sub New(dataGroupsUnion As DataGroupsUnion, dataGroupCollection As DataGroupCollection(Of T))
        MyBase.New()

        _dataGroupsUnion = dataGroupsUnion

        ' A reference comparison: only the ALLGROUPS instance itself selects every group, and
        ' another union listing all group IDs goes through InitGroups.
        If dataGroupsUnion Is DataGroupsUnion.ALLGROUPS Then
            Me.InitAllGroups(dataGroupsUnion, dataGroupCollection)
        Else
            Me.InitGroups(dataGroupsUnion, dataGroupCollection)
        End If
    End Sub

    Private Sub InitGroups(dataGroupsUnion As DataGroupsUnion, dataGroupCollection As DataGroupCollection(Of T))

        Dim i As Integer = 0
        ' One slot per listed ID, in list order; a duplicated ID puts the same group in two slots,
        ' so its items are counted and enumerated twice.
        ReDim _datagroups(dataGroupsUnion.Datagroups.Length - 1)

        For Each do_groupid In dataGroupsUnion.Datagroups

            _datagroups(i) = dataGroupCollection(do_groupid)
            i = i + 1

        Next

        Me.InitializeEventHandlers(_datagroups)
    End Sub

    Private Sub InitAllGroups(dataGroupsUnion As DataGroupsUnion, dataGroupCollection As DataGroupCollection(Of T))
        ReDim _datagroups(dataGroupCollection.Count - 1)
        ' Copies the groups in the collection's own order; an empty collection gives a zero-length
        ' array, since ReDim to -1 makes no slots.
        dataGroupCollection.CopyTo(_datagroups, 0)
        Me.InitializeEventHandlers(_datagroups)
    End Sub

    Private Sub InitializeEventHandlers(dataGroups() As T)

        If dataGroups Is Nothing = False Then

            For i As Integer = 0 To dataGroups.Length - 1

                ' Removing before adding keeps one subscription per group; with a group in two
                ' slots, the second pass removes and re-adds the first pass's handler.
                RemoveHandler dataGroups(i).FactChanged, AddressOf Me.NotifyFactChanged
                AddHandler dataGroups(i).FactChanged, AddressOf Me.NotifyFactChanged
            Next

        End If

    End Sub

    ''' <summary>
    ''' Items can't be created through the union; both Add overloads throw, so new items go into a
    ''' member group directly.
    ''' </summary>
    Public Function Add() As IDataItem Implements IDataItemCollection.Add
        Throw New InvalidOperationException("Not implemented")
    End Function

    Public Function Add(key As String) As IDataItem Implements IDataItemCollection.Add
        Throw New InvalidOperationException("Not implemented")
    End Function

    ''' <summary>
    ''' BaseName and ID read and write the same union ID, so setting either changes both; writes
    ''' reach the union object passed in, since only its reference is held.
    ''' </summary>
    Public Property BaseName As String Implements IDataItemCollection.BaseName
        Get
            Return _dataGroupsUnion.ID
        End Get
        Set(value As String)
            _dataGroupsUnion.ID = value
        End Set
    End Property

    Public Property GroupName As String Implements IDataItemCollection.GroupName
        Get
            ' GroupName maps to the union's description, not to any member group's name.
            Return _dataGroupsUnion.UnionDescription
        End Get
        Set(value As String)
            _dataGroupsUnion.UnionDescription = value
        End Set
    End Property

    Public Property ID As String Implements IFactCollection.ID
        Get
            Return _dataGroupsUnion.ID
        End Get
        Set(value As String)
            _dataGroupsUnion.ID = value
        End Set
    End Property

    Public Property Item(index As Integer) As IDataItem Implements IDataItemCollection.Item
        Get
            ' precCount is the number of items in groups already passed. Example: groups of 3 and
            ' 2 items, index 4: 0+3 > 4 fails and precCount becomes 3; 3+2 > 4 holds, so slot 1 of
            ' the second group is returned. An index of Count or more returns Nothing.
            Dim precCount As Integer = 0
            For Each dataGroup In _datagroups
                Dim dic As IDataItemCollection
                dic = DirectCast(dataGroup, IDataItemCollection)

                Dim aDataItem As IDataItem

                If (precCount + dic.Count) > index Then
                    If precCount = 0 Then
                        aDataItem = dic(index)
                    Else
                        aDataItem = dic(index - precCount)
                    End If

                    ' Whatever the owning group returns ends the search; later groups are not
                    ' tried even when it is Nothing.
                    If aDataItem Is Nothing = False Then
                        Return aDataItem
                    Else
                        Return Nothing
                    End If

                Else
                    precCount = precCount + dic.Count
                End If
            Next

            Return Nothing
        End Get
        Set(value As IDataItem)

        End Set
    End Property

    Public Property Item(key As String) As IDataItem Implements IDataItemCollection.Item
        Get
            Dim mydic As IDataItemCollection

            For Each vdic_i In _datagroups

                mydic = DirectCast(vdic_i, IDataItemCollection)

                ' Contains is checked first, so a group's indexer is only called for a key that
                ' group holds.
                If mydic.Contains(key) Then

                    Return mydic(key)

                End If
            Next

            Return Nothing
        End Get
        Set(value As IDataItem)

        End Set
    End Property

    Public Function Remove(key As String) As Boolean Implements IDataItemCollection.Remove, IFactCollection.Remove

        Dim mydic As IDataItemCollection
        Dim aDataItem As IDataItem
        For Each vdic_i In _datagroups

            mydic = DirectCast(vdic_i, IDataItemCollection)
            ' Unlike Item(key), each group's indexer is read without a Contains check, so the loop
            ' moves on only when that indexer returns Nothing for a missing key.
            aDataItem = mydic(key)

            If aDataItem Is Nothing = False Then
                ' The item removes itself and its result is returned; the search stops at the
                ' first group holding the key.
                Return aDataItem.Remove()
            End If

        Next

        Return False
    End Function

    Public Sub Save(ByRef item As IDataItem) Implements IDataItemCollection.Save
        Throw New InvalidOperationException("Not implemented")
    End Sub

    Public Function Serialize() As String Implements IDataItemCollection.Serialize
        Return Nothing
    End Function

    Public Sub Serialize(ByRef stream As System.IO.Stream) Implements IDataItemCollection.Serialize

    End Sub

    Public Sub CopyTo(ByVal array As System.Array, _
                      ByVal index As Integer) Implements IDataItemCollection.CopyTo

    End Sub

    Public ReadOnly Property Count() As Integer Implements IDataItemCollection.Count
        Get
            ' Summed on every call, so it follows changes in the groups; with groups of 3 and 2
            ' items it returns 5, and the valid Item indexes are 0 to 4.
            Dim n As Integer = 0
            Dim ditemcollection As IDataItemCollection
            For Each digroup In _datagroups
                ditemcollection = DirectCast(digroup, IDataItemCollection)
                n = n + ditemcollection.Count
            Next

            Return n
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements IDataItemCollection.IsSynchronized
        Get

        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements IDataItemCollection.SyncRoot
        Get
            Return Nothing
        End Get

    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements IDataItemCollection.GetEnumerator
        ' Each call builds a fresh enumerator over the same array, yielding items group by group
        ' in the numbering Item(index) uses.
        Return New UnionDataItemCollectionsEnumerator(_datagroups)
    End Function

    Public Function GetDataGroupEnum() As DataGroupEnum Implements IDataItemCollection.GetDataGroupEnum
        Return _dataGroupsUnion
    End Function

    Public Function Contains(ByVal key As String) As Boolean Implements IFactCollection.Contains

        Dim mydic As IDataItemCollection
        For Each vdic_i In _datagroups
            mydic = DirectCast(vdic_i, IDataItemCollection)

            If mydic.Contains(key) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Walks the groups with a cursor, draining each group's enumerator before moving to the next
    ''' slot.
    ''' </summary>
    Private Class UnionDataItemCollectionsEnumerator
        Implements IEnumerator

        Dim DataItemCollectionEnumerator As IEnumerator
        Dim DataGroupEnumerator As IEnumerator

        Private _dataGroups() As T

        Private cursor As Integer

        Public Sub New(dataGroups() As T)
            MyBase.New()
            _dataGroups = dataGroups
            ' Reset reads slot 0 when there is one. An empty array yields an empty
            ' sequence.
            Me.Reset()
        End Sub

        Public ReadOnly Property Current() As Object Implements IEnumerator.Current

            Get
                ' Valid only after MoveNext returned True; with no groups the inner enumerator is
                ' Nothing.
                Return DataItemCollectionEnumerator.Current
            End Get

        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            If DataItemCollectionEnumerator Is Nothing = False Then
                If DataItemCollectionEnumerator.MoveNext() = True Then
                    Return True
                End If
            End If

            ' GetUpperBound(0) is Length - 1, so the cursor stops at the last slot; for an empty
            ' array it is -1 and MoveNext ends at once.
            If cursor < _dataGroups.GetUpperBound(0) Then

                cursor = cursor + 1
                DataItemCollectionEnumerator = DirectCast(_dataGroups(cursor), IDataItemCollection).GetEnumerator()

                DataItemCollectionEnumerator.Reset()
                ' Recursing skips empty groups: with groups of 2, 0 and 1 items, after the second
                ' item the cursor passes slot 1, whose MoveNext fails, and reaches the item in
                ' slot 2. Each run of empty groups adds call depth.
                Return Me.MoveNext()

            Else

                Return False

            End If
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            cursor = 0
            If _dataGroups.Length > 0 Then
                DataItemCollectionEnumerator = _dataGroups(cursor).GetEnumerator()
                DataItemCollectionEnumerator.Reset()
            Else
                DataItemCollectionEnumerator = Nothing
            End If
        End Sub


    End Class

    Public Property UseFactChangedEvent As Boolean Implements IFactCollection.UseFactChangedEvent
        Get
            Return _useFactChangedEvent
        End Get
        Set(value As Boolean)
            _useFactChangedEvent = value
        End Set
    End Property
    ''' <summary>
    ''' True by default; when False, NotifyFactChanged drops every change.
    ''' </summary>
    Private _useFactChangedEvent As Boolean = True

    Public Overridable Sub NotifyFactChanged(sender As Object, e As FactChangedEventArgs)
        Try

            If _useFactChangedEvent = True Then

                ' Only Add, Remove and Save changes are relayed; other actions are dropped.
                If e.Action = FactChangedAction.Add Or _
                   e.Action = FactChangedAction.Remove Or _
                   e.Action = FactChangedAction.Save Then

                    Try
                        Dim delg As IFactCollection.FactChangedHandler
                        Dim allow As Boolean
                        ' The event's backing field is Nothing when no one subscribes;
                        ' GetInvocationList then throws and the catch below ends the call quietly.
                        For Each delg In FactChangedEvent.GetInvocationList()
                            Try
                                ' Each subscriber is judged on its own: with no item, or a target
                                ' that isn't an IInvocationID, it is called; a target that is the
                                ' changed item itself is skipped; otherwise it is called when the
                                ' item's ID equals the target's ID or is a key in its FactIDs.
                                ' Example: a target with ID A whose FactIDs holds B receives
                                ' changes to A and B but not to C.
                                If e.Item Is Nothing Then
                                    allow = True
                                Else
                                    If TypeOf delg.Target Is IInvocationID Then

                                        If e.Item Is delg.Target Then
                                            allow = False
                                        Else

                                            Dim o As IInvocationID
                                            o = DirectCast(delg.Target, IInvocationID)
                                            ' An item that isn't an ISimpleFact makes this cast
                                            ' throw, and the catch below then lets the subscriber
                                            ' through.
                                            allow = (DirectCast(e.Item, ISimpleFact).ID = o.ID)

                                            If allow = False Then
                                                If o.FactIDs Is Nothing = False Then
                                                    If o.FactIDs.ContainsKey(DirectCast(e.Item, ISimpleFact).ID) = True Then
                                                        allow = True
                                                    End If
                                                End If
                                            End If

                                            o = Nothing

                                        End If

                                    Else
                                        allow = True
                                    End If
                                End If
                            Catch ex As Exception
                                allow = True
                            End Try

                            If allow Then
                                ' The union becomes the sender. A handler that throws is caught by
                                ' the outer Try, which also ends the loop, so later subscribers
                                ' miss that change.
                                delg.Invoke(Me, e)
                            End If
                        Next
                    Catch ex As Exception

                    End Try

                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    Public Sub Merge(item As IDataItem) Implements IDataItemCollection.Merge
        Throw New Exception
    End Sub

    Public Sub Merge(items As IDataItemCollection) Implements IDataItemCollection.Merge
        Throw New Exception
    End Sub

    Public Property IsDirty As Boolean Implements IDataItemCollection.IsDirty
        Get
            ' A missing or empty array reads as clean; otherwise any dirty group makes the union
            ' dirty.
            If _datagroups Is Nothing Then
                Return False
            End If

            If _datagroups.Length = 0 Then
                Return False
            End If

            Dim groupcollection As IDataItemCollection
            For Each vdic_i In _datagroups
                groupcollection = DirectCast(vdic_i, IDataItemCollection)
                If groupcollection.IsDirty = True Then
                    Return True
                End If
            Next

            Return False

        End Get
        Set(value As Boolean)
            ' The value is pushed to every group, so setting False marks all members clean.
            If _datagroups Is Nothing = False Then
                Dim groupcollection As IDataItemCollection
                For Each vdic_i In _datagroups
                    groupcollection = DirectCast(vdic_i, IDataItemCollection)
                    groupcollection.IsDirty = value
                Next
            End If
        End Set
    End Property

End Class
