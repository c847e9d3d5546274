' Keeps data items in a string-keyed collection and turns item-level changes into fact-change
' notifications for listeners. Saves, removals and item refreshes all pass through
' OnRaiseChangedEvents into RaiseFactChangedEvent. That method sends each change only to the
' subscribers whose invocation ID matches the changed item's key. The interface indexers stamp
' every returned item with a data group built from the collection ID. Serialize wraps each item's
' own XML in an element named after GroupName, which is derived from the item type at
' construction. Merge lets BeforeMergeItem listeners veto each addition.
Imports System.IO
Imports System.Linq.Expressions
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports Renvetro.Fact

#Region " ControlList "

Partial Public Class DataItemCollection(Of T As IDataItem) : Inherits KeyedCollection(Of String, T)
    Implements IDataItemCollection, IDataItemCollectionTyped(Of T), IFactCollection, System.IDisposable

    Private resetEvent As New ListChangedEventArgs(ListChangedType.Reset, -1)

    ''' <summary>
    ''' Raised only through OnListChanged; binding clients reach it through IBindingList, since the
    ''' event itself is private.
    ''' </summary>
    Private Event ListChanged As ListChangedEventHandler Implements IBindingList.ListChanged

    ''' <summary>
    ''' Raised only by RaiseFactChangedEvent, and only while UseFactChangedEvent is True.
    ''' </summary>
    Public Event FactChanged As Fact.IFactCollection.FactChangedHandler Implements Fact.IFactCollection.FactChanged

    ''' <summary>
    ''' Listeners may set Cancel on the arguments to keep an item out of the collection during
    ''' Merge.
    ''' </summary>
    Public Event BeforeMergeItem As IDataItemCollection.MergeItemEventHandler Implements IDataItemCollection.BeforeMergeItem

    ''' <summary>
    ''' For T = TriggerItem this gives BaseName "TriggerItem" and GroupName "TriggerItemCollection",
    ''' the element name that Serialize writes.
    ''' </summary>
    Public Sub New()
        _basename = GetType(T).Name
        _groupName = _basename & "Collection"
    End Sub

#Region " Private Procedures "

    ''' <summary>
    ''' Each handler is removed before it is added, so calling this repeatedly for the same item
    ''' still leaves exactly one subscription per event; a Nothing item is ignored.
    ''' </summary>
    Private Sub InitializeHandlers(ByRef item As IDataItem)
        If (Not (item Is Nothing)) Then
            RemoveHandler item.UpdateDataItem, AddressOf Me.NotifyUpdateDataItem
            AddHandler item.UpdateDataItem, AddressOf Me.NotifyUpdateDataItem
            RemoveHandler item.AfterRefresh, AddressOf Me.NotifyAfterRefreshHandler
            AddHandler item.AfterRefresh, AddressOf Me.NotifyAfterRefreshHandler
        End If
    End Sub

    ''' <summary>
    ''' Every change notification in this class passes through here. A subclass can therefore filter
    ''' or extend notifications before RaiseFactChangedEvent applies the UseFactChangedEvent switch.
    ''' </summary>
    Public Overridable Sub OnRaiseChangedEvents(ByVal oldItem As IFact, ByVal item As IFact, _
        ByVal action As FactChangedAction)
        Me.RaiseFactChangedEvent(oldItem, item, action)
    End Sub

    ''' <summary>
    ''' All exceptions are swallowed, including those thrown by a listener. Invoke sits outside the
    ''' per-handler Try, so a throwing listener ends the loop and the listeners after it are not
    ''' called.
    ''' </summary>
    Private Sub RaiseFactChangedEvent(ByVal oldItem As IFact, ByVal item As IFact, ByVal action As FactChangedAction)

        Try

            If (Me._useFactChangedEvent) Then

                Dim e As New Fact.FactChangedEventArgs(item, oldItem, action)
                ' The group ID tells listeners which collection the change came from.
                e.GroupID = Me.GetDataGroupEnum.ID


                Try

                    ' The key comes from the new item, or from the old item when the new one
                    ' is Nothing. When both are Nothing no listener is called.
                    Dim key As String = Nothing
                    If (Not (item Is Nothing)) Then
                        key = item.ID
                    ElseIf (Not (oldItem Is Nothing)) Then
                        key = oldItem.ID
                    Else
                        Return
                    End If


                    ' Handlers are walked one at a time instead of through RaiseEvent so each can
                    ' be filtered by its target. When nobody has subscribed there is no list to
                    ' walk, and control leaves through the enclosing Catch without raising
                    ' anything.
                    Dim invocationList As [Delegate]() = FactChangedEvent.GetInvocationList()
                    Dim isOkToInvoke As Boolean
                    Dim handler As Fact.IFactCollection.FactChangedHandler
                    For Each handler In invocationList

                        Try

                            ' A target that exposes an invocation ID gets only changes whose key
                            ' equals its ID or appears in its FactIDs. Example: key "A1" and
                            ' target ID "B2" with FactIDs holding "A1" is invoked; with FactIDs
                            ' Nothing it is skipped. Other targets, including handlers whose
                            ' Target is Nothing, always receive the event.
                            If (TypeOf handler.Target Is Fact.IInvocationID) Then

                                ' An item is never told about its own change; Exit Try leaves
                                ' isOkToInvoke False for this handler.
                                If (item Is handler.Target) Then
                                    isOkToInvoke = False
                                    Exit Try
                                End If

                                Dim invocationID As Fact.IInvocationID = CType(handler.Target, Fact.IInvocationID)
                                isOkToInvoke = (key = invocationID.ID)
                                If (Not (isOkToInvoke)) Then
                                    If (Not (invocationID.FactIDs Is Nothing)) Then
                                        If (invocationID.FactIDs.ContainsKey(key)) Then
                                            isOkToInvoke = True
                                        End If
                                    End If
                                End If
                                invocationID = Nothing

                            Else
                                isOkToInvoke = True
                            End If

                        Catch
                            ' If the filtering check itself fails, the handler is invoked rather
                            ' than dropped.
                            isOkToInvoke = True
                        End Try

                        If (isOkToInvoke) Then
                            handler.Invoke(Me, e)
                        End If

                    Next

                Catch
                End Try

            End If

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Each item's AfterRefresh becomes a Refresh change with no old item; senders that are not
    ''' IFact are ignored.
    ''' </summary>
    Private Sub NotifyAfterRefreshHandler(ByVal sender As Object)
        If (TypeOf sender Is Fact.IFact) Then
            Me.OnRaiseChangedEvents(Nothing, DirectCast(sender, Fact.IFact), Fact.FactChangedAction.Refresh)
        End If
    End Sub


#End Region

#Region " Protected Procedures "

    ''' <summary>
    ''' Overridable, so a subclass can intercept list notifications before they reach bound
    ''' controls.
    ''' </summary>
    Protected Overridable Sub OnListChanged(ByVal ev As ListChangedEventArgs)
        RaiseEvent ListChanged(Me, ev)
    End Sub

#End Region

#Region " IFactCollection implementation "

#Region " Properties "

    Private _basename As String

    Public Property BaseName() As String Implements IDataItemCollection.BaseName
        Get
            Return _basename
        End Get
        Set(ByVal value As String)
            _basename = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed to IFactCollection under a separate private name so the key test reuses the base
    ''' KeyedCollection lookup.
    ''' </summary>
    Private Overloads Function Contains1(ByVal key As String) As Boolean Implements Fact.IFactCollection.Contains

        Return MyBase.Contains(key)

    End Function

    Private _dataGroupEnum As DataGroupEnum
    ''' <summary>
    ''' The group object is cached and rebuilt only when ID has changed since it was made. With ID
    ''' "X" the first call builds a group with ID "X" and later calls return that same group. After
    ''' ID becomes "Y", the next call replaces it.
    ''' </summary>
    Public Function GetDataGroupEnum() As DataGroupEnum Implements IDataItemCollection.GetDataGroupEnum

        If (_dataGroupEnum Is Nothing) Then
            _dataGroupEnum = New DataGroupEnum(Me._ID)
        ElseIf (_dataGroupEnum.ID <> Me._ID) Then
            _dataGroupEnum = New DataGroupEnum(Me._ID)
        End If

        Return _dataGroupEnum

    End Function

    Private _groupName As String

    Public Property GroupName() As String Implements IDataItemCollection.GroupName
        Get
            Return _groupName
        End Get
        Set(ByVal value As String)
            _groupName = value
        End Set
    End Property

    Private _ID As String

    Public Property ID() As String Implements Fact.IFactCollection.ID
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property

#End Region

#Region " Default"

    ''' <summary>
    ''' Both IDataItemCollection indexers set DataGroup on the item before returning it. Items read
    ''' through the typed base indexer or the IFactCollection indexers are not stamped.
    ''' </summary>
    Private Overloads Property IDataItemCollection_Item(ByVal index As Integer) As IDataItem _
        Implements IDataItemCollection.Item
        Get
            Dim dataItem As IDataItem = MyBase.Item(index)
            dataItem.DataGroup = GetDataGroupEnum()
            Return dataItem
        End Get
        Set(ByVal value As IDataItem)

            MyBase.Item(index) = CType(value, T)

        End Set
    End Property

    Private Overloads Property IDataItemCollection_Item(ByVal key As String) As IDataItem Implements IDataItemCollection.Item
        Get
            Dim dataItem As IDataItem = MyBase.Item(key)
            dataItem.DataGroup = GetDataGroupEnum()
            Return dataItem
        End Get
        Set(ByVal value As IDataItem)

        End Set
    End Property

#End Region

#Region " Remove "

    ''' <summary>
    ''' For a present key, this removes the item and raises a Clear change with the removed item as
    ''' the new item, so listeners are matched on its ID; it then returns True. For a missing key
    ''' nothing is raised and the implicit result is False.
    ''' </summary>
    Private Overloads Function Remove1(ByVal key As String) As Boolean Implements Fact.IFactCollection.Remove, IDataItemCollection.Remove

        If (Me.Contains(key)) Then
            Dim item As IDataItem = MyBase.Item(key)
            Me.Remove(key)
            Me.OnRaiseChangedEvents(Nothing, item, Fact.FactChangedAction.Clear)
            Return True
        End If

    End Function

#End Region

#Region " Save "

    ''' <summary>
    ''' The item's ID must already be a key, because the base indexer throws KeyNotFoundException
    ''' otherwise. Saving the very instance already stored does nothing. A different instance with
    ''' the same ID replaces the stored one and moves to the end of the list, and listeners receive
    ''' both the old and the new item.
    ''' </summary>
    Public Overloads Sub Save(ByRef item As IDataItem) Implements IDataItemCollection.Save

        Dim existentItem As IDataItem = MyBase.Item(item.ID)

        If (existentItem Is item) Then

        Else
            MyBase.RemoveItem(MyBase.IndexOf(CType(existentItem, T)))
            MyBase.Add(CType(item, T))
            Me.OnRaiseChangedEvents(existentItem, item, FactChangedAction.Save)
        End If


    End Sub

#End Region

#Region " Serialization "

    ''' <summary>
    ''' Serializes into a memory buffer and reads it back as text. It then removes every plain and
    ''' utf-8 XML declaration, so declarations written by items do not appear inside the wrapping
    ''' element.
    ''' </summary>
    Public Function Serialize() As String Implements IDataItemCollection.Serialize

        Dim serializedData As String
        Dim stream As Stream = New MemoryStream(1024)
        Me.Serialize(stream)
        stream.Position = 0
        Dim sr As New StreamReader(stream)
        serializedData = sr.ReadToEnd
        serializedData = serializedData.Replace("<?xml version=""1.0""?>", "")
        Return serializedData.Replace("<?xml version=""1.0"" encoding=""utf-8""?>", "")

    End Function

    ''' <summary>
    ''' Writes &lt;GroupName ID="..."&gt; followed by each item's own serialization, then the
    ''' closing tag. For GroupName "TriggerItemCollection" and ID "g1" the output opens with
    ''' &lt;TriggerItemCollection ID="g1"&gt;. The writer is flushed before the items write straight
    ''' to the stream; otherwise the buffered opening tag would land after their output.
    ''' </summary>
    Public Sub Serialize(ByRef stream As System.IO.Stream) Implements IDataItemCollection.Serialize

        Dim sw As New StreamWriter(stream)
        sw.Write("<" & Me.GroupName)
        sw.Write(" ID=""" & Me.ID & """")
        sw.Write(">")
        sw.Flush()

        Dim di As T
        Using en As IEnumerator(Of T) = Me.GetEnumerator

            While en.MoveNext
                di = en.Current
                di.Serialize(stream)
            End While

        End Using

        ' Flushed again so the closing tag reaches the stream; the writer is not disposed, which
        ' leaves the caller's stream open.
        sw.Write("</" & Me.GroupName & ">")
        sw.Flush()

    End Sub

#End Region

#End Region

#Region " IBindingList INTERFACE "

#Region " Implementation "

    ''' <summary>
    ''' Binding clients create rows through the same Add1 path that the IFactCollection Add
    ''' overloads use.
    ''' </summary>
    Private Function AddNew() As Object Implements IBindingList.AddNew
        Return Add1()
    End Function

#End Region

#Region " Properties "

    Public ReadOnly Property AllowEdit() As Boolean Implements IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowNew() As Boolean Implements IBindingList.AllowNew
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowRemove() As Boolean Implements IBindingList.AllowRemove
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property IsSorted() As Boolean Implements IBindingList.IsSorted
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements IBindingList.SortDirection
        Get
            ' SupportsSorting is False, so the sort members throw instead of returning a value.
            Throw New NotSupportedException()
        End Get
    End Property

    Public ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements IBindingList.SortProperty
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    Public ReadOnly Property SupportsChangeNotification() As Boolean Implements IBindingList.SupportsChangeNotification
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsSearching() As Boolean Implements IBindingList.SupportsSearching
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsSorting() As Boolean Implements IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property

#End Region

#Region " Methods "


    Private Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements IBindingList.AddIndex
        Throw New NotSupportedException()
    End Sub

    Public Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements IBindingList.ApplySort
        Throw New NotSupportedException()
    End Sub

    Public Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements IBindingList.Find
        Throw New NotSupportedException()
    End Function

    Public Sub RemoveIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements IBindingList.RemoveIndex
        Throw New NotSupportedException()
    End Sub

    Public Sub RemoveSort() Implements IBindingList.RemoveSort
        Throw New NotSupportedException()
    End Sub

    Public ReadOnly Property RaisesItemChangedEvents() As Boolean Implements System.ComponentModel.IRaiseItemChangedEvents.RaisesItemChangedEvents
        Get
            Return True
        End Get
    End Property

#End Region

#Region " ITypedList Implementation "

    Private properties As PropertyDescriptorCollection

    Public Function GetItemProperties(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ITypedList.GetItemProperties
        Dim pdc As PropertyDescriptorCollection = Nothing

        If (listAccessors Is Nothing) Then
            ' The list accessors are the set of PropertyDescriptors defining the properties
            ' each item of the list exposes.
            pdc = Me.properties
        Else
            ' Return the set of PropertyDescriptors for the Type entailed by the list accessors.
            pdc = ListBindingHelper.GetListItemProperties(listAccessors(0).PropertyType)
        End If

        Return pdc

    End Function

    ''' <summary>
    ''' Binding clients see the item type's name, for example "TriggerItem", regardless of
    ''' GroupName.
    ''' </summary>
    Public Function GetListName(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As String Implements System.ComponentModel.ITypedList.GetListName
        Return GetType(T).Name
    End Function

#End Region

#End Region

#Region " IFactCollection Interface "

    Private Overloads Function Add() As IFact _
        Implements IFactCollection.Add
        Return Add1()
    End Function

    Private Overloads Function Add(ByVal key As String) As IFact _
        Implements IFactCollection.Add
        Return Add1(key)
    End Function

    Private Property IFactCollection_Item(ByVal index As Integer) As IFact _
        Implements IFactCollection.Item
        Get
            Return MyBase.Item(index)
        End Get
        Set(ByVal value As IFact)
        End Set
    End Property

    Private Property IFactCollection_Item(ByVal key As String) As IFact _
        Implements IFactCollection.Item
        Get
            Return MyBase.Item(key)
        End Get
        Set(ByVal value As IFact)
        End Set
    End Property

    ''' <summary>
    ''' Narrows the fact to IDataItem and reuses the Save above, so the same ID precondition
    ''' applies; a fact that is not an IDataItem fails the cast.
    ''' </summary>
    Private Overloads Sub Save(ByVal fact As IFact) _
       Implements IFactCollection.Save
        Me.Save(CType(fact, IDataItem))
    End Sub

    ''' <summary>
    ''' When False, RaiseFactChangedEvent raises nothing, although Save and Remove still change the
    ''' collection.
    ''' </summary>
    Private _useFactChangedEvent As Boolean = True

    Public Property UseFactChangedEvent() As Boolean Implements IFactCollection.UseFactChangedEvent
        Get
            Return _useFactChangedEvent
        End Get
        Set(ByVal value As Boolean)
            _useFactChangedEvent = value
        End Set
    End Property

#End Region

#Region " Merge"

    ''' <summary>
    ''' If an item's key is already present, the base Add throws ArgumentException. A listener that
    ''' wants to avoid this must set Cancel.
    ''' </summary>
    Public Sub Merge(ByVal dataItem As IDataItem) Implements IDataItemCollection.Merge

        Dim args As New MergeItemEventArgs(dataItem)
        RaiseEvent BeforeMergeItem(Me, args)
        If Not args.Cancel Then
            Me.Add(CType(dataItem, T))
        End If

    End Sub

    ''' <summary>
    ''' Items are merged one at a time, so BeforeMergeItem fires once per item and a cancel affects
    ''' only that item.
    ''' </summary>
    Public Sub Merge(ByVal dataItems As IDataItemCollection) Implements IDataItemCollection.Merge

        Dim dataItem As IDataItem
        For Each dataItem In dataItems
            Me.Merge(dataItem)
        Next


    End Sub

#End Region

#Region " DIRTY"

    Private _isDirty As Boolean
    Public Property IsDirty() As Boolean Implements IDataItemCollection.IsDirty
        Get
            Return _isDirty
        End Get
        Set(ByVal value As Boolean)
            _isDirty = value
        End Set
    End Property

#End Region

#Region " DISPOSE implementation."

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Runs the Dispose(Boolean) cleanup, then tells the garbage collector not to finalize this
    ''' instance.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

#End Region
