' Keeps RangeItem objects in a bindable list and lets callers treat it as a collection keyed by
' each item's ID, found by a linear scan from the front. The keyed Add, Save and the
' UpdateRangeItemHandler setter all hook the shared update handler onto items, and they remove it
' first so that each item holds the delegate once. Adding an ID that is already present puts the
' new item at the old item's position instead of appending a second one. The IFactCollection
' members are private wrappers around the public keyed members or the base BindingList.
Imports Renvetro.Data
Imports System.ComponentModel
Imports Renvetro.Fact

Public Class RangeItemCollection
    Inherits BindingList(Of RangeItem)
    Implements IFactCollection

    ''' <summary>
    ''' when adding new
    ''' </summary>
    Public Property UpdateRangeItemHandler() As IDataItem.UpdateDataItemHandler
        Get
            Return _updateRangeItemHandler
        End Get
        Set(ByVal Value As IDataItem.UpdateDataItemHandler)
            Dim rngItm As RangeItem
            ' Rewires every item already in the list: the old handler is detached, and the new one
            ' is removed before it is added, so no item ends up subscribed twice. Items added
            ' later get the handler through Add or Save.
            For Each rngItm In Me
                ' A failure on one item is swallowed, so the remaining items are still rewired and
                ' the new value is still stored below.
                Try
                    ' First try to remove in case it has already been added
                    If Not _updateRangeItemHandler Is Nothing Then
                        RemoveHandler rngItm.UpdateDataItem, _updateRangeItemHandler
                    End If

                    If Not Value Is Nothing Then
                        RemoveHandler rngItm.UpdateDataItem, Value
                        AddHandler rngItm.UpdateDataItem, Value

                    End If
                Catch ex As Exception

                End Try
            Next

            ' Stored after the loop so that the loop can still detach the previous handler.
            _updateRangeItemHandler = Value
        End Set
    End Property
    Private _updateRangeItemHandler As IDataItem.UpdateDataItemHandler

    ''' <summary>
    ''' Shadows only hides the base Add for callers holding a RangeItemCollection reference; through
    ''' a BindingList or IList reference the base Add runs, with no ID check and no handler.
    ''' </summary>
    Public Shadows Sub Add(ByVal item As RangeItem)
        Dim idx As Integer = GetIndexFromKey(item.ID)

        RemoveHandler item.UpdateDataItem, Me.UpdateRangeItemHandler
        AddHandler item.UpdateDataItem, Me.UpdateRangeItemHandler

        ' An item whose ID is present takes the old item's position; for example, adding an item
        ' with ID "A" to [A, B] still leaves two items, with the new A at index 0.
        If idx <> -1 Then
            Me(idx) = item
        Else
            MyBase.Add(item)
        End If
    End Sub

    ''' <summary>
    ''' Returns the existing item for key, or creates, appends and returns a new RangeItem(key);
    ''' either way the handler is re-attached once.
    ''' </summary>
    Public Shadows Function Add(ByVal key As String) As RangeItem
        Dim idx As Integer = GetIndexFromKey(key)
        Dim item As RangeItem

        If idx <> -1 Then
            item = Me(idx)
        Else
            item = New RangeItem(key)
            MyBase.Add(item)
        End If

        RemoveHandler item.UpdateDataItem, Me.UpdateRangeItemHandler
        AddHandler item.UpdateDataItem, Me.UpdateRangeItemHandler

        Return item

    End Function

    ''' <summary>
    ''' ' There is no keyed collection class for the binding list, so having to lookup this way.
    ''' </summary>
    Public Function Contains(ByVal key As String) As Boolean
        If GetIndexFromKey(key) <> -1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The getter returns Nothing for an unknown key, and the setter does nothing for an unknown
    ''' key, so assigning through this indexer never adds an item.
    ''' </summary>
    Default Public Overloads Property Item(ByVal key As String) As RangeItem
        Get
            Dim idx As Integer = GetIndexFromKey(key)
            If idx <> -1 Then
                Return Me(idx)
            End If

            Return Nothing
        End Get

        Set(ByVal value As RangeItem)
            Dim idx As Integer = GetIndexFromKey(key)
            If idx <> -1 Then
                Me(idx) = value
            End If
        End Set

    End Property


    ''' <summary>
    ''' Returns False without touching the list when no item has the key; otherwise it removes the
    ''' first match through the base list.
    ''' </summary>
    Public Function Remove(ByVal key As String) As Boolean
        Dim idx As Integer = GetIndexFromKey(key)
        If idx = -1 Then Return False

        Return MyBase.Remove(Me(idx))
    End Function

    ''' <summary>
    ''' Returns the zero-based position of the first item whose ID equals key, or -1; each keyed
    ''' member pays one full pass per call.
    ''' </summary>
    Private Function GetIndexFromKey(ByVal key As String) As Integer
        Dim idx As Integer = 0
        Dim rngItem As RangeItem
        For Each rngItem In Me
            If rngItem.ID = key Then
                Return idx
            End If
            idx = idx + 1
        Next

        Return -1
    End Function

#Region "IFactCollection"
#Region "IReadCol"
    ''' <summary>
    ''' Creates the item through BindingList.AddNew, which does not pass through the shadowed Add,
    ''' so this item gets no update handler attached.
    ''' </summary>
    Private Function IFactCollection_Add() As IFact Implements IFactCollection.Add
        Return AddNew()
    End Function


    Private Function IFactCollection_Add(ByVal key As String) As IFact Implements IFactCollection.Add
        Return Add(key)

    End Function

    Private Function IFactCollection_Contains(ByVal key As String) As Boolean Implements IFactCollection.Contains
        Return Contains(key)

    End Function

    ''' <summary>
    ''' ' must be private b/c there could be a sub-table collection with already a property ID.
    ''' </summary>
    Private Property ID As String Implements IFactCollection.ID
        Get
            Return _ID
        End Get
        Set(ByVal Value As String)
            _ID = Value
        End Set
    End Property
    Private _ID As String

    Private Property IFactCollection_Item(ByVal index As Integer) As IFact Implements IFactCollection.Item
        Get
            Return Me.Item(index)
        End Get
        Set(ByVal Value As IFact)
            ' The cast throws unless Value is a RangeItem or Nothing, and the write goes straight
            ' to that position with no handler wiring.
            Me.Item(index) = CType(Value, RangeItem)
        End Set
    End Property

    Private Property IFactCollection_Item(ByVal key As String) As IFact Implements IFactCollection.Item
        Get
            Return Me.Item(key)
        End Get
        Set(ByVal Value As IFact)
            ' Ignored when the key is absent, as with the public keyed setter.
            Me.Item(key) = CType(Value, RangeItem)
        End Set
    End Property

    Private Function IFactCollection_Remove(ByVal key As String) As Boolean Implements IFactCollection.Remove
        Return Remove(key)

    End Function

    ''' <summary>
    ''' Upserts by ID. The replace path writes through SetItem and attaches the update handler
    ''' itself, as the shadowed Add does for new IDs.
    ''' </summary>
    Public Sub Save(ByVal fact As IFact) Implements IFactCollection.Save
        ' Both branches cast fact to RangeItem, which throws for any other IFact type.
        If Contains(fact.ID) Then
            Dim rngItm As RangeItem = CType(fact, RangeItem)
            RemoveHandler rngItm.UpdateDataItem, Me.UpdateRangeItemHandler
            AddHandler rngItm.UpdateDataItem, Me.UpdateRangeItemHandler
            MyBase.SetItem(GetIndexFromKey(fact.ID), rngItm)
        Else
            Add(CType(fact, RangeItem))
        End If
    End Sub

#End Region

#Region "IFactChanged"
    ' Avoids the secondary event and just use the primary events
    Private _usefactChangedEvent As Boolean = True

    <System.ComponentModel.Browsable(False)> _
    Public Property UseFactChangedEvent() As Boolean Implements IFactCollection.UseFactChangedEvent
        Get
            Return _usefactChangedEvent
        End Get
        Set(ByVal Value As Boolean)
            _usefactChangedEvent = Value
        End Set
    End Property

    Public Event FactChanged As IFactCollection.FactChangedHandler Implements IFactCollection.FactChanged

#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Forwards the find and replace options unchanged to each item in list order.
    ''' </summary>
    Public Sub ReplaceValues(ByVal find As String, ByVal replacement As String, Optional ByVal ExactMatch As Boolean = True, Optional ByVal SearchFormulas As Boolean = False)
        Dim rngItm As RangeItem
        For Each rngItm In Me

            rngItm.ReplaceValues(find, replacement, ExactMatch, SearchFormulas)
        Next
    End Sub
#End Region

End Class
