' Holds rule groups keyed by their ID and resolves rules by a group-qualified ID. A lookup by a
' union object returns a merged view. The all-groups view is cached, and because it copies the
' group list when built, every shadowed Add, Remove and Clear drops the cache so the next lookup
' rebuilds it. GetRule checks existence at each step and returns Nothing instead of throwing.
Imports System.Diagnostics
Imports System.Collections.ObjectModel

Public Class RuleGroupCollection

    Inherits KeyedCollection(Of String, IRuleCollection)

    ''' <summary>
    ''' Holds the ALLGROUPS view between changes. Nothing means it must be rebuilt.
    ''' </summary>
    Private _cacheUnionAllGroups As IRuleCollection

    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
    End Sub 'New

    ''' <summary>
    ''' An ID with no group part searches all groups. An ID with a group part searches only that
    ''' group and returns Nothing if the group is absent.
    ''' </summary>
    Public Function GetRule(ByVal longRuleId As String) As IRule
        Dim ruleGroupId As String
        Dim parser As New Renvetro.Fact.ParseLongID(longRuleId)
        ruleGroupId = parser.GroupID
        Dim ruleID As String = parser.ID
        If ruleGroupId Is Nothing Then
            If Not Me(RuleGroupsUnion.ALLGROUPS).Contains(ruleID) Then
                Return Nothing
            End If
            Return Me(RuleGroupsUnion.ALLGROUPS)(ruleID)
        Else
            If Not Contains(ruleGroupId) Then
                Return Nothing
            End If
            If Not Me(ruleGroupId).Contains(ruleID) Then
                Return Nothing
            End If
            Return Me(ruleGroupId)(ruleID)
        End If
    End Function

    Protected Overrides Function GetKeyForItem(ByVal item As IRuleCollection) As String

        ' Group IDs are the keys, so the keyed collection rejects a second group with the same ID.
        Return item.ID

    End Function

    Default Public Overloads Property Item(ByVal ruleGroup As RuleGroupEnum) As IRuleCollection
        Get
            Return MyBase.Item(ruleGroup.ID)
        End Get
        'Note: I don't know what a set might mean.
        Set(ByVal Value As IRuleCollection)
        End Set
    End Property
    Default Public Overloads ReadOnly Property Item(ByVal ruleGroupsUnion As RuleGroupsUnion) As IRuleCollection
        Get
            ' ALLGROUPS is matched by reference, so only the shared instance is cached. Any other
            ' union, even one with the same ID, is built anew on every access.
            If ruleGroupsUnion Is RuleGroupsUnion.ALLGROUPS Then
                If _cacheUnionAllGroups Is Nothing Then
                    _cacheUnionAllGroups = New UnionRuleCollections(ruleGroupsUnion, Me)
                End If
                Return _cacheUnionAllGroups
            End If
            Return New UnionRuleCollections(ruleGroupsUnion, Me)
        End Get
    End Property

    ''' <summary>
    ''' These members shadow rather than override, so only calls made through a RuleGroupCollection
    ''' reference clear the cache.
    ''' </summary>
    Public Shadows Sub Add(ByVal item As IRuleCollection)
        _cacheUnionAllGroups = Nothing
        MyBase.Add(item)
    End Sub
    Public Shadows Function Remove(ByVal key As String) As Boolean
        _cacheUnionAllGroups = Nothing
        Return MyBase.Remove(key)
    End Function
    Public Shadows Function Remove(ByVal item As IRuleCollection) As Boolean
        _cacheUnionAllGroups = Nothing
        Return MyBase.Remove(item)
    End Function
    Public Shadows Sub Clear()
        _cacheUnionAllGroups = Nothing
        MyBase.Clear()
    End Sub
    Public Shadows Sub ClearItems()
        _cacheUnionAllGroups = Nothing
        MyBase.ClearItems()
    End Sub
End Class
