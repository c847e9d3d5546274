' Joins several trigger collections into one ITriggerCollection. The constructor takes them from a
' TriggerGroupCollection, either every group for ALLGROUPS or the groups a TriggerGroupsUnion
' names. It stores them in an array once. Every lookup, count and enumeration then walks that
' array in order. Earlier groups therefore win keyed lookups and come first in positional
' indexing, enumeration and fact-id searches. A nested enumerator chains the groups' own
' enumerators into one sequence.
Imports System.Collections

Public Class UnionTriggerCollections
    Implements ITriggerCollection
    ''' <summary>
    ''' Sub-collections in the order lookups visit them; stays Nothing when ALLGROUPS meets an empty
    ''' group collection.
    ''' </summary>
    Private _triggerGroups As ITriggerCollection()
    ''' <summary>
    ''' Descriptor given to New; it picks the groups and also stores this collection's ID.
    ''' </summary>
    Private _triggerGroupsUnion As TriggerGroupsUnion
    Private _useItemChangedEvent As Boolean = False
    'Si _TriggerGroupsUnion = TriggerGroupsUnion.AllGroups alors il faut copier les elements de 
    'triggerGroupsCollection ' dans le 1er parametre passé au new. Dans ce cas, les modixication des triggergroups
    'n'affecteront plus la Collection Union.
    Public Sub New(ByVal triggerGroupsUnion As TriggerGroupsUnion, ByVal TriggerGroupCollection As TriggerGroupCollection)
        _triggerGroupsUnion = triggerGroupsUnion
        ' Is compares references, so only the ALLGROUPS instance itself takes the take-everything
        ' path; any other descriptor is read group by group.
        If triggerGroupsUnion Is TriggerGroupsUnion.ALLGROUPS Then
            InitAllGroups(TriggerGroupCollection)
        Else
            Try
                Dim i As Integer = 0
                ' One slot per group the descriptor names, filled in the descriptor's order with
                ' the collection the indexer returns for that TriggerGroupEnum.
                ReDim _triggerGroups(triggerGroupsUnion.TriggerGroups.Length - 1)
                Dim triggerGroup As TriggerGroupEnum
                For Each triggerGroup In triggerGroupsUnion.TriggerGroups
                    _triggerGroups(i) = TriggerGroupCollection(triggerGroup)
                    i += 1
                Next
            Catch
                ' A failed lookup propagates unchanged, so the constructor fails rather than
                ' leaving slots unfilled.
                Throw
            End Try
        End If
    End Sub
    Private Sub InitAllGroups(ByVal triggerGroupCollection As TriggerGroupCollection)
        ' An empty source leaves the array Nothing instead of allocating a zero-length one.
        If triggerGroupCollection.Count = 0 Then
            _triggerGroups = Nothing
        Else
            ReDim _triggerGroups(triggerGroupCollection.Count - 1)
            ' Filled through the group collection's own CopyTo, starting at slot 0.
            triggerGroupCollection.CopyTo(_triggerGroups, 0)
        End If
    End Sub

    Public Property ID() As String Implements ITriggerCollection.ID
        Get
            ' The ID lives in the descriptor, so reads and writes go there and any other holder of
            ' that descriptor sees the change.
            Return _triggerGroupsUnion.ID
        End Get
        Set(ByVal value As String)
            _triggerGroupsUnion.ID = value
        End Set
    End Property

    Public Property Item(ByVal index As Integer) As ITrigger Implements ITriggerCollection.Item
        Get
            'locate the trigger group that would contains the item in the subcollections
            Dim offset As Integer = 0
            ' Positions run through the groups end to end. With counts 3 and 5, index 4 fails
            ' 0+3>4, so the offset becomes 3. Then 3+5>4 selects position 1 of the second group.
            ' An index at or past the total returns Nothing.
            Dim tc As ITriggerCollection
            For Each tc In _triggerGroups
                If offset + tc.Count > index Then
                    Dim itm As ITrigger = tc(index - offset)
                    If itm IsNot Nothing Then
                        Return itm
                    Else
                        Return Nothing
                    End If
                End If 'if the item is in the current subcollection
                offset += tc.Count
            Next
            Return Nothing
        End Get
        Set(ByVal value As ITrigger)

        End Set
    End Property

    Public Property Item(ByVal key As String) As ITrigger Implements ITriggerCollection.Item
        Get
            'locate the trigger group that would contains the item in the subcollections
            Dim tc As ITriggerCollection
            ' The first group whose lookup yields a non-Nothing trigger wins, so the same key in a
            ' later group is never reached.
            For Each tc In _triggerGroups
                Dim itm As ITrigger = tc.Item(key)
                If itm IsNot Nothing Then
                    Return itm
                End If 'if the item is in the current subcollection
            Next
            Return Nothing
        End Get
        Set(ByVal value As ITrigger)

        End Set
    End Property

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo

    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            ' Recomputed on each call from the groups' current counts; nothing is cached.
            Dim total As Integer
            Dim tc As ITriggerCollection
            For Each tc In _triggerGroups
                total += tc.Count
            Next
            Return total
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get

        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' The enumerator walks the same array, so items come group by group in the order
        ' Item(index) numbers them.
        Return New UnionCollectionsEnumerator(_triggerGroups)
    End Function

    Public Function Contains(ByVal key As String) As Boolean Implements ITriggerCollection.Contains
        Dim tc As ITriggerCollection
        ' Stops at the first group that reports the key.
        For Each tc In _triggerGroups
            If tc.Contains(key) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Class UnionCollectionsEnumerator
        Implements System.Collections.IEnumerator
        ''' <summary>
        ''' Enumerator of the group currently being walked; Current reads straight from it.
        ''' </summary>
        Private DataItemCollectionEnumerator As System.Collections.IEnumerator
        Private DataGroupEnumerator As System.Collections.IEnumerator
        Private _dataGroups As ITriggerCollection()
        Public Sub New(ByVal dataGroups As ITriggerCollection())
            _dataGroups = dataGroups
            Reset()
        End Sub
        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return DataItemCollectionEnumerator.Current
            End Get
        End Property
        ''' <summary>
        ''' Index into _dataGroups of the group being walked; Reset puts it back to 0.
        ''' </summary>
        Dim cursor As Integer
        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' First try to advance within the current group.
            If DataItemCollectionEnumerator IsNot Nothing AndAlso DataItemCollectionEnumerator.MoveNext Then
                Return True
            Else
                ' When the current group is exhausted, move to the next group if one is left and
                ' retry. The recursive call passes over empty groups until an item is found or the
                ' last group is finished.
                If cursor < _dataGroups.GetUpperBound(0) Then
                    cursor += 1
                    DataItemCollectionEnumerator = _dataGroups(cursor).GetEnumerator
                    DataItemCollectionEnumerator.Reset()
                    Return MoveNext()
                Else
                    Return False
                End If
            End If
        End Function
        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            cursor = 0
            ' Restarts at the first group and resets its enumerator, so the sequence begins before
            ' that group's first item.
            DataItemCollectionEnumerator = _dataGroups(cursor).GetEnumerator
            DataItemCollectionEnumerator.Reset()
        End Sub
    End Class

    Public ReadOnly Property Items(ByVal factId As String, factGroup As String) As ITrigger() Implements ITriggerCollection.Items
        Get

        End Get
    End Property

    Public ReadOnly Property Items(ByVal factId As String) As ITrigger() Implements ITriggerCollection.Items
        Get
            Dim ret As ITrigger() = Nothing
            Dim tc As ITriggerCollection
            Dim triggers As ITrigger() = Nothing
            For Each tc In _triggerGroups
                triggers = tc.Items(factId)
                ' The matches of every group are joined, in group order.
                If ret Is Nothing Then
                    ' The first non-Nothing array is kept as returned, without copying. Groups
                    ' returning Nothing add nothing, and the result is Nothing if every group
                    ' does.
                    ret = triggers
                ElseIf triggers IsNot Nothing Then
                    ' Concat builds a new array each time a later group contributes matches.
                    ret = ret.Concat(triggers).ToArray()
                End If
            Next
            Return ret
        End Get
    End Property
End Class
