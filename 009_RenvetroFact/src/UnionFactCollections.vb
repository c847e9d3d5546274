''' <summary>
''' Presents several fact collections of a FactGroupCollection as one IFactCollection: the ALLGROUPS
''' union copies every group, and any other union keeps those of its listed groups that exist. The
''' group array is taken once at construction, so groups added to the source afterwards are not
''' seen. Key lookup and Contains check the groups in array order and answer from the first match.
''' Item(index) counts across all groups, and GetEnumerator walks each group's facts in turn. ID
''' reads and writes the FactGroupsUnion's own ID.
''' </summary>
Public Class UnionFactCollections
    Implements IFactCollection

    Private _factGroups() As IFactCollection
    Private _factGroupsUnion As FactGroupsUnion
    Private _useItemChangedEvent As Boolean = False

    Public Sub New(ByVal factGroupsUnion As FactGroupsUnion, ByVal factGroupCollection As FactGroupCollection)
        _factGroupsUnion = factGroupsUnion
        'validate if it's a union of all groups or just a few
        If factGroupsUnion Is FactGroupsUnion.ALLGROUPS Then
            InitAllGroups(factGroupCollection)
        Else

            ' A listed group that is not in the collection makes Item throw. The exception is
            ' swallowed and that group is skipped, so the array holds only the groups found.
            Try
                Dim index = 0
                ReDim _factGroups(factGroupsUnion.FactGroups.Length - 1)

                For Each group As FactGroupEnum In factGroupsUnion.FactGroups
                    Try
                        ' The FactGroupEnum indexer resolves the group by its ID; index counts
                        ' only the groups kept, so found groups fill the array without gaps.
                        Dim found As IFactCollection = factGroupCollection.Item(group)
                        If Not found Is Nothing Then
                            _factGroups(index) = found
                            index += 1
                        End If
                    Catch

                    End Try
                Next
                ' Trims unused slots: three listed groups with two found leave a length-2 array,
                ' and none found gives ReDim to -1, an empty array.
                ReDim Preserve _factGroups(index - 1)
            Catch

            End Try
        End If
    End Sub

    Private Sub InitAllGroups(ByVal factGroupCollection As FactGroupCollection)
        ' An empty FactGroupCollection gives a bound of -1, so the array is empty; CopyTo keeps
        ' the collection's order.
        ReDim _factGroups(factGroupCollection.Count - 1)
        factGroupCollection.CopyTo(_factGroups, 0)
    End Sub

    Public Property ID() As String Implements IFactCollection.ID
        Get
            Return _factGroupsUnion.ID
        End Get
        Set(ByVal value As String)
            _factGroupsUnion.ID = value
        End Set
    End Property


    ''' <summary>
    ''' The index is one-based across all groups. With group sizes 3 and 2, index 3 returns the
    ''' first group's third fact. Index 4 passes the first group, so it returns element 4-3-1 = 0 of
    ''' the second. Index 0 asks the first group for -1, which a FactCollection rejects with
    ''' ArgumentOutOfRangeException. An index past the total returns Nothing.
    ''' </summary>
    Default Public Overloads Property Item(ByVal index As Integer) As IFact Implements IFactCollection.Item
        Get
            Dim currentGroupIndex As Integer = 0

            For Each group As IFactCollection In _factGroups
                If currentGroupIndex + group.Count >= index Then
                    Dim fact As IFact = group(index - currentGroupIndex - 1)
                    If Not fact Is Nothing Then
                        Return fact
                    Else
                        Return Nothing
                    End If
                Else
                    currentGroupIndex = currentGroupIndex + group.Count
                End If
            Next

            Return Nothing
        End Get
        Set(ByVal value As IFact)


        End Set
    End Property

    Default Public Overloads Property Item(ByVal key As String) As Renvetro.Fact.IFact Implements IFactCollection.Item
        Get
            For Each group As IFactCollection In _factGroups
                Dim fact As IFact
                ' Contains is checked first because a FactCollection's string indexer throws on a
                ' missing key instead of returning Nothing.
                If Not group.Contains(key) Then Continue For

                fact = group(key)
                If Not fact Is Nothing Then
                    Return fact
                End If

            Next
            Return Nothing
        End Get
        Set(ByVal value As Renvetro.Fact.IFact)
        End Set
    End Property

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements IFactCollection.CopyTo

    End Sub

    Public ReadOnly Property Count() As Integer Implements IFactCollection.Count
        Get

        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements IFactCollection.IsSynchronized
        Get

        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements IFactCollection.SyncRoot
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements IFactCollection.GetEnumerator
        Return New UnionCollectionsEnumerator(_factGroups)
    End Function

    Public Function Contains(ByVal key As String) As Boolean Implements IFactCollection.Contains
        For Each group As IFactCollection In _factGroups
            If group.Contains(key) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Event FactChanged(ByVal sender As Object, ByVal e As FactChangedEventArgs) Implements IFactCollection.FactChanged

    Public Property UseFactChangedEvent() As Boolean Implements IFactCollection.UseFactChangedEvent
        Get

        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    Public Sub Save(ByVal fact As IFact) Implements IFactCollection.Save
        Dim group As IFactCollection = Nothing

        ' Stops at the first group whose indexer returns a fact for fact.ID and saves there. When
        ' the loop ends without a match, group is left on the last group; with no groups it stays
        ' Nothing and nothing is saved.
        For Each group In _factGroups
            Dim item As Renvetro.Fact.IFact = group(fact.ID)
            If Not item Is Nothing Then
                Exit For
            End If
        Next
        If Not group Is Nothing Then
            group.Save(fact)

        End If

    End Sub

    Function Add() As IFact Implements IFactCollection.Add
        Return Nothing
    End Function

    Function Add(ByVal key As String) As IFact Implements IFactCollection.Add
        Return Nothing
    End Function

    Public Function Remove(ByVal key As String) As Boolean Implements IFactCollection.Remove
        Dim group As IFactCollection


        Try

            For Each group In _factGroups
                Dim item As Renvetro.Fact.IFact = group(key)
                If Not item Is Nothing Then
                    ' The fact removes itself through IEditableFact; a fact that is not an
                    ' IEditableFact throws InvalidCastException, which the Catch absorbs, and any
                    ' path ending without Return yields the default False.
                    Return CType(item, IEditableFact).Remove()

                End If
            Next

        Catch

        End Try

    End Function


    ''' <summary>
    ''' Chains the groups' own enumerators: cursor is the position in the group array, and
    ''' DataItemCollectionEnumerator walks the group at that position.
    ''' </summary>
    Private Class UnionCollectionsEnumerator
        Implements Collections.IEnumerator
        Dim DataItemCollectionEnumerator As Collections.IEnumerator
        Dim DataGroupEnumerator As Collections.IEnumerator
        Dim _dataGroups() As IFactCollection
        Dim cursor As Integer

        Sub New(ByVal dataGroups() As IFactCollection)
            Me._dataGroups = dataGroups
            Me.Reset()
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return DataItemCollectionEnumerator.Current

            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext

            ' When the current group is exhausted, MoveNext moves to the next group and recurses,
            ' so empty groups are skipped: with sizes 2, 0 and 1 it yields two facts, passes the
            ' empty group, yields the last fact, then returns False.
            If (Not DataItemCollectionEnumerator Is Nothing AndAlso DataItemCollectionEnumerator.MoveNext) Then
                Return True
            ElseIf cursor < _dataGroups.GetUpperBound(0) Then
                cursor += 1
                DataItemCollectionEnumerator = _dataGroups(cursor).GetEnumerator
                ' Reset places the new enumerator before its first fact, so the recursive MoveNext
                ' lands on that fact.
                DataItemCollectionEnumerator.Reset()

                Return Me.MoveNext

            Else
                Return False
            End If

        End Function


        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ''reloads the item enumerator by the first group
            cursor = 0
            ' Starts at the first group. With no groups there is nothing to enumerate.
            If _dataGroups.Length = 0 Then
                DataItemCollectionEnumerator = Nothing
                Return
            End If
            DataItemCollectionEnumerator = _dataGroups(cursor).GetEnumerator
            DataItemCollectionEnumerator.Reset()
        End Sub
    End Class

End Class
