' Holds trigger groups keyed by their ID and resolves triggers by a group-qualified ID. A lookup
' by a union object returns a merged view, and the all-groups view is cached until the next
' shadowed Add, Remove or Clear. Unlike the rule collection, GetTrigger does no existence checks.
' An empty collection yields Nothing for any union.
Imports System.Diagnostics
Imports System.Collections.ObjectModel

Public Class TriggerGroupCollection
    Inherits KeyedCollection(Of String, ITriggerCollection)

    Private _cacheUnionAllGroups As ITriggerCollection

    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' A missing named group makes the keyed lookup throw KeyNotFoundException. With no group part,
    ''' the search goes through the all-groups view.
    ''' </summary>
    Public Function GetTrigger(ByVal longTriggerId As String) As ITrigger
        Dim parser As New Renvetro.Fact.ParseLongID(longTriggerId)
        Dim triggerGroupId As String = parser.GroupID
        Dim triggerID As String = parser.ID

        If triggerGroupId Is Nothing Then
            Return Me(TriggerGroupsUnion.ALLGROUPS)(triggerID)
        Else
            Return Me(triggerGroupId)(triggerID)
        End If
    End Function

    Protected Overrides Function GetKeyForItem(ByVal item As ITriggerCollection) As String
        ' Group IDs are the keys, so the keyed collection rejects duplicate IDs.
        Return item.ID
    End Function

    Default Public Overloads Property Item(ByVal triggerGroup As TriggerGroupEnum) As ITriggerCollection
        Get
            Return MyBase.Item(triggerGroup.ID)
        End Get
        'Note: I don't know what a set might mean.
        Set(ByVal Value As ITriggerCollection)
        End Set
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal triggerGroupsUnion As TriggerGroupsUnion) As ITriggerCollection
        Get
            ' With no groups, every union lookup returns Nothing and the cache is cleared, so
            ' callers must handle Nothing.
            If Me.Count = 0 Then
                _cacheUnionAllGroups = Nothing
                Return _cacheUnionAllGroups
            End If
            ' Only the shared ALLGROUPS instance, matched by reference, is cached. Other unions
            ' are rebuilt on each access.
            If triggerGroupsUnion Is TriggerGroupsUnion.ALLGROUPS Then
                If _cacheUnionAllGroups IsNot Nothing Then
                    Return _cacheUnionAllGroups
                End If
                _cacheUnionAllGroups = New UnionTriggerCollections(triggerGroupsUnion, Me)
                Return _cacheUnionAllGroups
            End If
            Return New UnionTriggerCollections(triggerGroupsUnion, Me)
        End Get
    End Property

    ''' <summary>
    ''' These members shadow rather than override, so only calls made through a
    ''' TriggerGroupCollection reference clear the cache.
    ''' </summary>
    Public Shadows Sub Add(ByVal item As ITriggerCollection)
        _cacheUnionAllGroups = Nothing
        MyBase.Add(item)
    End Sub

    Public Shadows Function Remove(ByVal key As String) As Boolean
        _cacheUnionAllGroups = Nothing
        Return MyBase.Remove(key)
    End Function

    Public Shadows Function Remove(ByVal item As ITriggerCollection) As Boolean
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

    Public Sub NotifyFactChanged(ByVal sender As Object, ByVal e As Renvetro.Fact.FactChangedEventArgs)


    End Sub
End Class
