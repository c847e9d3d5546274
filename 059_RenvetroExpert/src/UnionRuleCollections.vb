''' <summary>
''' Presents several rule groups as one IRuleCollection. The constructor captures an array of
''' groups: a copy of every group for ALLGROUPS, or the listed groups looked up by ID otherwise, so
''' groups added to the collection later are not seen. Key lookups and Contains search the groups in
''' array order, and the first match wins. Index lookups walk the cumulative group sizes, and
''' enumeration chains the groups' enumerators one after another. The Item setters do nothing.
''' </summary>
Public Class UnionRuleCollections
    Implements IRuleCollection
    Private _RuleGroups() As IRuleCollection
    Private _RuleGroupsUnion As RuleGroupsUnion
    Private _useItemChangedEvent As Boolean = False

    Public Sub New(ByVal RuleGroupsUnion As RuleGroupsUnion, ByVal RuleGroupCollection As RuleGroupCollection)
        _RuleGroupsUnion = RuleGroupsUnion
        If RuleGroupsUnion Is RuleGroupsUnion.ALLGROUPS Then
            InitAllGroups(RuleGroupCollection)
        Else

            Try
                Dim index As Integer = 0

                ' One slot per listed group. A group ID absent from the collection makes the keyed
                ' lookup throw, and construction fails.
                ReDim _RuleGroups(RuleGroupsUnion.RuleGroups.Length - 1)
                Dim rg As RuleGroupEnum
                For Each rg In RuleGroupsUnion.RuleGroups
                    _RuleGroups(index) = RuleGroupCollection.Item(rg)
                    index += 1
                Next
            Catch
                Throw
            End Try
        End If

    End Sub
    Private Sub InitAllGroups(ByVal RuleGroupCollection As RuleGroupCollection)
        ReDim _RuleGroups(RuleGroupCollection.Count - 1)
        RuleGroupCollection.CopyTo(_RuleGroups, 0)
    End Sub

    ''' <summary>
    ''' This is the union object's own ID, so setting it renames the shared union, including
    ''' ALLGROUPS for every collection that uses it.
    ''' </summary>
    Public Property ID() As String Implements IRuleCollection.ID
        Get
            Return _RuleGroupsUnion.ID
        End Get
        Set(ByVal Value As String)
            _RuleGroupsUnion.ID = Value
        End Set
    End Property
    ''' <summary>
    ''' Example: for groups holding 3 and 2 rules and index 4, the first group fails 0+3&gt;4 and
    ''' start becomes 3. The second group passes 3+2&gt;4 and returns its item 1. An index past the
    ''' total returns Nothing.
    ''' </summary>
    Default Public Overloads Property Item(ByVal index As Integer) As IRule Implements IRuleCollection.Item
        Get
            Dim start As Integer = 0
            Dim group As IRuleCollection
            For Each group In _RuleGroups
                If start + group.Count > index Then
                    Dim found As IRule = group(index - start)
                    If found IsNot Nothing Then Return found
                    Return Nothing
                End If
                start += group.Count
            Next
            Return Nothing

        End Get
        Set(ByVal Value As IRule)
        End Set
    End Property

    ''' <summary>
    ''' Returns the rule from the first group that contains the key, so the same key in a later
    ''' group is hidden.
    ''' </summary>
    Default Public Overloads Property Item(ByVal key As String) As IRule Implements IRuleCollection.Item
        Get
            Dim group As IRuleCollection
            Dim found As IRule
            For Each group In _RuleGroups
                If group.Contains(key) Then
                    found = group(key)
                    Return found
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal Value As IRule)
        End Set
    End Property

    Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements IRuleCollection.CopyTo
    End Sub

  Public ReadOnly Property Count() As Integer Implements Renvetro.Expert.IRuleCollection.Count
    Get
        Dim count_ As Integer
        Return count_
    End Get
  End Property

  Public ReadOnly Property IsSynchronized() As Boolean Implements Renvetro.Expert.IRuleCollection.IsSynchronized
    Get
      Dim isSynchronized_ As Boolean
      Return isSynchronized_
    End Get
  End Property

  Public ReadOnly Property SyncRoot() As Object Implements Renvetro.Expert.IRuleCollection.SyncRoot
    Get
      Return Nothing
    End Get
  End Property

  Public Function GetEnumerator() As System.Collections.IEnumerator Implements IRuleCollection.GetEnumerator
        Return New UnionCollectionsEnumerator(_RuleGroups)
    End Function

    Public Function Contains(ByVal key As String) As Boolean Implements IRuleCollection.Contains
        Dim group As IRuleCollection
        For Each group In _RuleGroups
            If group.Contains(key) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Enumerates the groups' items back to back, moving to the next group whenever the current one
    ''' runs out.
    ''' </summary>
    Private Class UnionCollectionsEnumerator
        Implements IEnumerator
        Private DataItemCollectionEnumerator As IEnumerator

        Private DataGroupEnumerator As IEnumerator

        Private _dataGroups() As IRuleCollection

        Private cursor As Integer
        Public Sub New(ByVal dataGroups() As IRuleCollection)
            _dataGroups = dataGroups
            Reset()
        End Sub

        Public ReadOnly Property Current() As Object Implements IEnumerator.Current
            Get
                Return DataItemCollectionEnumerator.Current
            End Get
        End Property


        ''' <summary>
        ''' When the current group runs out, the cursor advances and MoveNext recurses, which also
        ''' skips empty groups. Example: groups of sizes 2, 0 and 1 yield three items and then
        ''' False.
        ''' </summary>
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            If DataItemCollectionEnumerator IsNot Nothing AndAlso DataItemCollectionEnumerator.MoveNext Then
                Return True
            Else
                If cursor < _dataGroups.GetUpperBound(0) Then
                    cursor += 1
                    DataItemCollectionEnumerator = _dataGroups(cursor).GetEnumerator()
                    DataItemCollectionEnumerator.Reset()
                    Return MoveNext()
                Else
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' Reset reads the first group directly, so the union must hold at least one group.
        ''' </summary>
        Public Sub Reset() Implements IEnumerator.Reset
            cursor = 0
            DataItemCollectionEnumerator = _dataGroups(cursor).GetEnumerator()
            DataItemCollectionEnumerator.Reset()
        End Sub

    End Class
End Class
