' Defines the fact contracts and two keyed containers: FactCollection keys facts by their ID, and
' FactGroupCollection keys fact collections by their collection ID. FactGroupCollection.GetFact
' resolves a long ID of the form group/id through ParseLongID. It searches the named group or,
' when there is no group part, the union of all groups. That all-groups union is built once and
' held until the Add, Remove, Clear or ClearItems overloads here reset it. Lookups can also be
' memoized in a fact cache whose entries get a refresh handler attached as they are stored and
' detached when caching is switched off.
Imports System.ComponentModel

<CLSCompliant(True)> _
Public Delegate Sub AfterRefreshHandler(ByVal sender As Object)

<CLSCompliant(True)> _
Public Delegate Sub OnRefreshHandler(ByVal sender As Object, ByVal e As FactRefreshCancelEventArgs)


''' <summary>
''' An <see cref="IFact"></see> is like a database record or an object that has an item (Id).
''' <para>
''' The <see cref="Save"></see> method of an <see cref="IEditableFact"></see>, saves the changes from a <see cref="IFact"></see> to a server
''' </para>
''' </summary>
''' <remarks>
''' </remarks>
''' 
<CLSCompliant(True)> _
Public Interface IFact
    Inherits IVariableFact, IRefresh, IFactChanged

End Interface

''' <summary>
''' A keyed collection of <see cref="Renvetro.Fact.IFact"></see> items.
''' </summary>
''' <remarks></remarks>
<CLSCompliant(True)> _
Public Interface IFactCollection
    Inherits System.Collections.ICollection

    Delegate Sub FactChangedHandler(ByVal sender As Object, ByVal e As FactChangedEventArgs)

    Event FactChanged As FactChangedHandler

    Property ID() As String

    Default Property Item(ByVal index As Integer) As IFact

    Default Property Item(ByVal key As String) As IFact

    Function Contains(ByVal key As String) As Boolean

    Sub Save(ByVal fact As IFact)

    Function Add() As IFact

    Function Add(ByVal key As String) As IFact

    Function Remove(ByVal key As String) As Boolean

    Property UseFactChangedEvent() As Boolean

End Interface

''' <summary>
''' Implementation of <see cref="Renvetro.Fact.IFactCollection"></see>
''' </summary>
''' <remarks></remarks>
Public Class FactCollection
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, Renvetro.Fact.IFact)
    Implements IFactCollection

    Public Event FactChanged(ByVal sender As Object, ByVal e As FactChangedEventArgs) Implements IFactCollection.FactChanged

    Private _id As String
    Private _useFactChangedEvent As Boolean = True

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal id As String)
        Me.New()
        _id = id

    End Sub

    ''' <summary>
    ''' KeyedCollection indexes each fact under its ID, so adding a second fact with an ID already
    ''' present throws ArgumentException, and changing a fact's ID after it is added leaves it
    ''' indexed under the old key.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As Renvetro.Fact.IFact) As String
        Return item.ID
    End Function

    Public Overloads Property Item(ByVal index As Integer) As Renvetro.Fact.IFact Implements IFactCollection.Item
        Get
            Return MyBase.Item(index)
        End Get
        Set(ByVal value As Renvetro.Fact.IFact)
        End Set
    End Property

    Public Overloads Property Item(ByVal key As String) As Renvetro.Fact.IFact Implements IFactCollection.Item
        Get
            ' A missing key throws KeyNotFoundException rather than returning Nothing; GetFact
            ' relies on its Catch for that case.
            Return MyBase.Item(key)
        End Get
        Set(ByVal value As Renvetro.Fact.IFact)
        End Set
    End Property

    ''' <summary>
    ''' Shadows the inherited Contains(key) so it can be bound to the interface member; it answers
    ''' the same way.
    ''' </summary>
    Public Shadows Function Contains(ByVal key As String) As Boolean Implements IFactCollection.Contains
        Return MyBase.Contains(key)
    End Function

    Public Property ID() As String Implements IFactCollection.ID
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Property UseFactChangedEvent() As Boolean Implements IFactCollection.UseFactChangedEvent
        Get
            Return _useFactChangedEvent
        End Get
        Set(ByVal value As Boolean)
            _useFactChangedEvent = value
        End Set
    End Property

    ''' <summary>
    ''' Acts as insert-or-replace: any fact with the same ID is removed first so Add does not throw
    ''' on the duplicate key. The saved fact goes to the end, e.g. saving a new b into [a, b, c]
    ''' leaves [a, c, b].
    ''' </summary>
    Public Sub Save(ByVal fact As IFact) Implements IFactCollection.Save
        If MyBase.Contains(fact.ID) Then
            Me.Remove(fact.ID)
        End If

        Me.Add(fact)
    End Sub

    Private Function IFactCollection_Add() As IFact Implements IFactCollection.Add
        Return Nothing
    End Function


    Private Function IFactCollection_Add(ByVal key As String) As IFact Implements IFactCollection.Add
        Return Nothing
    End Function


    ''' <summary>
    ''' KeyedCollection.Remove returns False when no fact has that key.
    ''' </summary>
    Private Function IFactCollection_Remove(ByVal key As String) As Boolean Implements IFactCollection.Remove
        Return Me.Remove(key)
    End Function
End Class

Public Interface IGetFact

    Function GetFact(ByVal ID As String) As ISimpleFact

End Interface


''' <summary>
''' <para>
''' When implemented in a class, identifies an item in memory and on a store.
''' </para>
''' </summary>
''' <remarks></remarks>
Public Interface IInvocationID
    Property ID() As String

    Property FactIDs() As Dictionary(Of String, ParseLongID)
End Interface

''' <summary>
''' Groups a collection of <see cref="Renvetro.Fact.IFactCollection"></see>
''' </summary>
''' <remarks></remarks>
<CLSCompliant(True)> _
Public Class FactGroupCollection
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, IFactCollection)
    Implements IGetFact

    ''' <summary>
    ''' Holds the ALLGROUPS union once the FactGroupsUnion indexer builds it. The union copies the
    ''' group list when it is constructed, so each member here that changes the groups sets this to
    ''' Nothing to force a rebuild.
    ''' </summary>
    Private _cacheUnionAllGroups As IFactCollection
    Private _factCache As Dictionary(Of String, IFact)
    ''' <summary>
    ''' False by default, so GetFact searches on every call until caching is turned on.
    ''' </summary>
    Private _useFactCache As Boolean

    Public Sub New()
        MyBase.New()

    End Sub

    Protected Overrides Function GetKeyForItem(ByVal item As Renvetro.Fact.IFactCollection) As String
        Return item.ID
    End Function

    Public Function GetFact(ByVal longFactId As String) As Renvetro.Fact.IFact
        'note: not efficient. 
        Try
            ' With caching on, a repeated long ID is answered from the dictionary without parsing
            ' or searching.
            If UseFactCache AndAlso FactCache.ContainsKey(longFactId) Then
                Return FactCache.Item(longFactId)
            End If

            Dim fact As IFact = Nothing
            Dim id As String
            Dim groupID As String

            ' For example "rates/USD" yields group "rates" and ID "USD", while "USD" alone yields
            ' a Nothing group and so is looked up across all groups.
            Dim parseLongID As New ParseLongID(longFactId)
            groupID = parseLongID.GroupID
            id = parseLongID.ID

            If groupID Is Nothing Then
                ' The shared ALLGROUPS instance selects the FactGroupsUnion indexer, which reuses
                ' the cached union; that union answers from the first group holding the ID, or
                ' with Nothing.
                fact = Me.Item(FactGroupsUnion.ALLGROUPS).Item(id)

            Else

                ' An unknown group or ID throws KeyNotFoundException from the keyed indexers,
                ' which the Catch below turns into Nothing.
                fact = Me.Item(groupID).Item(id)
            End If

            ' Only found facts are cached, so a miss is searched again on the next call;
            ' AddHandlerForRefresh is called as each fact enters the cache and is undone by
            ' RemoveHandlerForRefresh when the cache is dropped.
            If UseFactCache AndAlso Not fact Is Nothing Then
                fact.AddHandlerForRefresh()
                FactCache.Add(longFactId, fact)

            End If

            Return fact
        Catch
            Return Nothing

        End Try
    End Function

    Public Property UseFactCache() As Boolean
        Get
            Return _useFactCache
        End Get
        Set(ByVal value As Boolean)
            _useFactCache = value
            ' Switching off goes through the FactCache setter, so the refresh handlers are
            ' detached and the dictionary released; switching on creates nothing until the getter
            ' is next read.
            If value = False Then
                FactCache = Nothing
            End If

        End Set
    End Property

    Public Property FactCache() As Dictionary(Of String, IFact)
        Get
            ' Created on first read, so the getter never returns Nothing.
            If _factCache Is Nothing Then
                _factCache = New Dictionary(Of String, IFact)
            End If
            Return _factCache
        End Get
        Set(ByVal value As Dictionary(Of String, IFact))

            ' Handlers are detached only when Nothing is assigned; assigning another dictionary
            ' replaces the old one as it is.
            If value Is Nothing AndAlso Not _factCache Is Nothing Then
                For Each fact As IFact In _factCache.Values
                    fact.RemoveHandlerForRefresh()
                Next

            End If

            _factCache = value
        End Set
    End Property

    ''' <summary>
    ''' Gets a <see cref="Renvetro.Fact.IFactCollection"></see> by it's key, 
    ''' </summary>
    ''' <param name="factGroup">The key, in a form of an <see cref="Renvetro.Fact.FactGroupEnum"></see></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public Overloads Property Item(ByVal factGroup As Renvetro.Fact.FactGroupEnum) As Renvetro.Fact.IFactCollection
        Get
            ' Looks the group up by its ID string through the inherited keyed indexer, which
            ' throws KeyNotFoundException for an unknown group.
            Return Me.Item(factGroup.ID)
        End Get
        Set(ByVal value As Renvetro.Fact.IFactCollection)

        End Set
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal factGroupsUnion As FactGroupsUnion) As IFactCollection
        Get
            ' Identity, not ID, decides the outcome: only the shared ALLGROUPS instance is cached.
            ' Any other union, even one whose ID is also ALLGROUPS, is built afresh on each read.
            If factGroupsUnion Is FactGroupsUnion.ALLGROUPS AndAlso Not _cacheUnionAllGroups Is Nothing Then
                Return _cacheUnionAllGroups
            End If
            If Not factGroupsUnion Is FactGroupsUnion.ALLGROUPS Then
                Return New UnionFactCollections(factGroupsUnion, Me)
            End If
            _cacheUnionAllGroups = New UnionFactCollections(factGroupsUnion, Me)
            Return _cacheUnionAllGroups
        End Get
    End Property

    Public Overloads Sub Add(ByVal item As Renvetro.Fact.IFactCollection)
        ' Cleared before the change so the next ALLGROUPS read rebuilds the union from the current
        ' groups.
        _cacheUnionAllGroups = Nothing
        MyBase.Add(item)
    End Sub

    Public Overloads Function Remove(ByVal key As String) As Boolean
        _cacheUnionAllGroups = Nothing
        Return MyBase.Remove(key)
    End Function

    Public Overloads Function Remove(ByVal item As Renvetro.Fact.IFactCollection) As Boolean
        _cacheUnionAllGroups = Nothing
        Return MyBase.Remove(item)
    End Function

    Public Overloads Sub Clear()
        _cacheUnionAllGroups = Nothing
        MyBase.Clear()
    End Sub


    Public Overloads Sub ClearItems()
        _cacheUnionAllGroups = Nothing
        MyBase.ClearItems()
    End Sub

    Private Function IGetFact_GetFact(ByVal ID As String) As ISimpleFact Implements IGetFact.GetFact
        Return Me.GetFact(ID)
    End Function
End Class

''' <summary>
''' <para>
''' The <see cref="Save"></see> method of an <see cref="IEditableFact"></see>, saves the changes from a <see cref="IFact"></see> to a server
''' </para>
''' </summary>
''' <remarks>
''' </remarks>
''' 
<CLSCompliant(True)> _
Public Interface IEditableFact
    Inherits IFact, IValue, INotifyPropertyChanged

    Sub Save()

    Function Remove() As Boolean
End Interface


''' <summary>
''' Represents a read only Value insubject to change inside a Collection of objects (<see cref="Renvetro.Fact.IFactCollection"></see>).
''' <para>
''' A <see cref="Renvetro.Fact.IFactCollection"></see> can have a dependancy declared through an Id e.g: Country="USA", Bonds="AA"
''' </para>
''' <para>Each Collection of values can then be grouped under a <see cref="Renvetro.Fact.FactGroupEnum"></see> </para>
''' </summary>
''' <remarks></remarks>
<CLSCompliant(True)> _
Public Interface ISimpleFact

    Property ID() As String

    Property Value() As Object

End Interface

''' <summary>
''' Identifies one fact group by its ID string, which the FactGroupEnum indexer of
''' FactGroupCollection uses as the lookup key.
''' </summary>
<CLSCompliant(True)> _
Public Class FactGroupEnum
    Private _groupID As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal groupID As String)
        _groupID = groupID
    End Sub

    Public Property ID() As String
        Get
            Return _groupID
        End Get
        Set(ByVal value As String)
            _groupID = value
        End Set
    End Property

End Class

<CLSCompliant(True)> _
Public Class FactGroupsUnion
    Inherits FactGroupEnum

    ''' <summary>
    ''' Has no FactGroups array; UnionFactCollections recognizes it by reference and takes every
    ''' group instead.
    ''' </summary>
    Public Shared ALLGROUPS As New FactGroupsUnion(Nothing, "ALLGROUPS", "A union of all fact groups")


    Public Sub New(ByVal factGroups() As FactGroupEnum, ByVal unionID As String, ByVal unionDescription As String)
        MyBase.New(unionID)

        _factGroups = factGroups
        _unionDescription = unionDescription
    End Sub

    Private _unionDescription As String

    Public Property UnionDescription() As String
        Get
            Return _unionDescription
        End Get
        Set(ByVal value As String)
            _unionDescription = value
        End Set
    End Property

    Private _factGroups() As FactGroupEnum
    ''' <summary>
    ''' Returns the stored array itself, so callers share its elements with this union.
    ''' </summary>
    Public ReadOnly Property FactGroups() As FactGroupEnum()
        Get
            Return _factGroups
        End Get
    End Property

End Class
