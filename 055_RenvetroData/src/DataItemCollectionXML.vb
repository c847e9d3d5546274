' Keeps a list of typed data items inside an XML group element, via XMLKeyedCollection, and
' presents it as a bindable list, a fact collection and a typed item collection. Every change made
' through Add, Save, Remove and Merge goes to the inner collection first. It then raises
' ListChanged for bound controls and FactChanged for listeners, and FactChanged is filtered per
' handler. Items handed out by Item(index), Item(key) and the enumerator are stamped with a
' DataGroupEnum built from the collection ID, and NotifyUpdateDataItem is attached to them.
' Serialize wraps each item's own XML in an element named after GroupName.
Imports System.ComponentModel
Imports Renvetro.Fact
Imports System.Xml
Imports Renvetro.Expert

Partial Public Class DataItemCollectionXML(Of T As {IDataItem})
	Implements IDataItemCollection
	Implements IDataItemCollectionTyped(Of T)
	Implements IFactCollection

	''' <summary>Event raised when an item is changed, added or removed</summary>
	Private Event ListChanged As System.ComponentModel.ListChangedEventHandler Implements System.ComponentModel.IBindingList.ListChanged

	Public Event FactChanged(ByVal obj As Object, ByVal e As Renvetro.Fact.FactChangedEventArgs) Implements Renvetro.Fact.IFactCollection.FactChanged
	Public Event BeforeMergeItem As IDataItemCollection.MergeItemEventHandler Implements IDataItemCollection.BeforeMergeItem

	''' <summary>
	''' Shared by every Clear call; index -1 with Reset tells binding clients to reread the whole
	''' list.
	''' </summary>
	Private resetEvent As New System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.Reset, -1)
	Private _baseName As String
	Private _groupName As String
	Private _ID As String
	''' <summary>
	''' Friend so derived collections in this assembly can reach its XML group element directly, as
	''' TriggerItemCollectionXML does for XPath queries.
	''' </summary>
	Friend _internalCollection As XMLKeyedCollection(Of T)
	Private _dataGroupEnum As DataGroupEnum
	''' <summary>
	''' When False, RaiseFactChangedEvent returns before building any arguments, so no handler sees
	''' changes until it is set back to True.
	''' </summary>
	Private _useFactChangedEvent As Boolean = True

	''' <summary>
	''' Cache of items in memory that are being edited.  When similar items are persisted to the collection.  The
	''' already opened cached item can then be synchronized.
	''' </summary>
	''' <remarks></remarks>
	Private itemsBeingEditedCache As New Generic.Dictionary(Of String, T)
	Private _isdirty As Boolean = False

	''' <summary>
	''' Built once per instance in the parameterless constructor and returned by GetItemProperties
	''' when a binder asks for the top-level item properties.
	''' </summary>
	Private properties As PropertyDescriptorCollection

	''' <summary>
	''' Every other constructor chains here, so properties is always filled before use. Only
	''' Browsable(True) properties of T are kept, and Sort orders them by name.
	''' </summary>
	Sub New()
		Dim itemType As Type = GetType(T)
		Dim attrs(0) As Attribute

		attrs(0) = New BrowsableAttribute(True)
		Dim col As PropertyDescriptorCollection = TypeDescriptor.GetProperties(itemType, attrs)
		properties = col.Sort
	End Sub


	Sub New(ByVal ID As String, ByVal groupName As String, ByVal baseName As String, ByVal internalCollection As XMLKeyedCollection(Of T))
		Me.New()
		_ID = ID
		_baseName = baseName
		_groupName = groupName
		_internalCollection = internalCollection
	End Sub

	Sub New(ByVal ID As String, ByVal baseName As String, ByVal xmlGroupElement As XmlElement)
		Me.New()
		_ID = ID
		_baseName = baseName
		_groupName = xmlGroupElement.Name
		_internalCollection = New XMLKeyedCollection(Of T)(xmlGroupElement, baseName)
	End Sub

	''' <summary>
	''' Builds a standalone document whose root element is named after ID, so ID must be a legal XML
	''' element name or LoadXml throws. For example, ID "Triggers" gives the root element
	''' "Triggers", which also becomes GroupName.
	''' </summary>
	Sub New(ByVal ID As String, ByVal baseName As String)
		Me.New()
		_ID = ID
		_baseName = baseName
		Dim x As New XmlDocument
		x.LoadXml(String.Concat("<", ID, "/>"))
		Dim e As XmlElement = x.DocumentElement
		_groupName = e.Name
		_internalCollection = New XMLKeyedCollection(Of T)(e, baseName)
	End Sub

	Public Overridable Property BaseName() As String Implements IDataItemCollection.BaseName
		Get
			Return _baseName
		End Get
		Set(ByVal Value As String)
			_baseName = Value
		End Set
	End Property

	Public Overridable Property GroupName() As String Implements IDataItemCollection.GroupName
		Get
			Return _groupName
		End Get
		Set(ByVal Value As String)
			_groupName = Value
		End Set
	End Property

	Public Overridable Property Item(ByVal index As Integer) As IDataItem Implements IDataItemCollection.Item
		Get
			' Each read stamps the current data group and hooks NotifyUpdateDataItem, so an item
			' fetched by index reports updates back through this collection.
			Dim retval As IDataItem = _internalCollection(index)
			retval.DataGroup = GetDataGroupEnum()
			InitializeHandlers(retval)
			Return retval
		End Get
		Set(ByVal Value As IDataItem)
			Throw New System.NotSupportedException("Invalid set operation.  You may not set a collection items by index value.")
		End Set
	End Property

	Public Overridable Property Item(ByVal key As String) As IDataItem Implements IDataItemCollection.Item
		Get
			' The inner lookup can yield Nothing for an unknown key. That value is returned
			' unchanged, and stamping is skipped.
			Dim retVal As IDataItem = _internalCollection(key)
			If retVal IsNot Nothing Then
				retVal.DataGroup = GetDataGroupEnum()
				InitializeHandlers(retVal)
			End If

			Return retVal
		End Get
		Set(ByVal Value As IDataItem)
		End Set
	End Property

	Private Sub InitializeHandlers(ByRef item As IDataItem)
		If item Is Nothing Then
			Exit Sub
		End If

		' Removing first keeps one subscription per item however many times it is read;
		' RemoveHandler on a handler that is not attached does nothing.
		RemoveHandler item.UpdateDataItem, AddressOf NotifyUpdateDataItem
		AddHandler item.UpdateDataItem, AddressOf NotifyUpdateDataItem
	End Sub

	Public Overridable Function Remove(ByVal key As String) As Boolean Implements IDataItemCollection.Remove, IFactCollection.Remove
		' The index and old item are read before removal, because after it the key no longer
		' resolves. IsDirty is set and ItemDeleted is raised even when Remove returns False.
		Dim index As Integer = _internalCollection.GetIndex(key)
		Dim oldFact As IDataItem = _internalCollection(key)
		Me.IsDirty = True
		Dim retval As Boolean = _internalCollection.Remove(key)
		OnListChanged(New ListChangedEventArgs(ListChangedType.ItemDeleted, index))
		RaiseChangedEvents(oldFact, Nothing, FactChangedAction.Remove)

		Return retval
	End Function

	Private Sub RaiseChangedEvents(ByVal oldItem As IFact, ByVal item As IFact, ByVal action As FactChangedAction)
		RaiseFactChangedEvent(oldItem, item, action)
	End Sub

	Private Sub RaiseFactChangedEvent(ByVal oldItem As IFact, ByVal item As IFact, ByVal action As FactChangedAction)

		' FactChangedEvent is the hidden delegate field behind FactChanged, and it is Nothing
		' while no handler is attached.
		If FactChangedEvent Is Nothing Then
			Exit Sub
		End If

		Try

			If _useFactChangedEvent = False Then
				Exit Sub
			End If

			' GroupID comes from GetDataGroupEnum, so it follows the collection's current ID.
			Dim args As New FactChangedEventArgs(item, oldItem, action)
			args.GroupID = Me.GetDataGroupEnum.ID

			Try
				' The new item's ID is used when present; on Remove only oldItem exists. With
				' both Nothing no event is raised.
				Dim factID As String = Nothing
				If item IsNot Nothing Then
					factID = item.ID
				ElseIf oldItem IsNot Nothing Then
					factID = oldItem.ID
				Else
					'We have a problem!
					Exit Sub
				End If


				' Each handler is called on its own so targets that implement IInvocationID only
				' get changes they care about. An exception from a handler lands in the outer
				' Catch and the remaining handlers are skipped.
				Dim DelegateList() As [Delegate] = FactChangedEvent.GetInvocationList
				Dim IsOkToInvoke As Boolean

				For Each handler As IFactCollection.FactChangedHandler In DelegateList
					Try
						' Targets that are not IInvocationID, including shared methods with a
						' Nothing target, are always called.
						If TypeOf (handler.Target) Is IInvocationID Then

							' The item that caused the change is not told about its own change.
							If item Is handler.Target Then
								IsOkToInvoke = False
								Continue For
							End If


							Dim invocationID As IInvocationID = handler.Target
							' For example, with factID "A", a target whose ID is "B" is still
							' called when its FactIDs contains "A", and skipped otherwise.
							IsOkToInvoke = (factID = invocationID.ID)
							If Not IsOkToInvoke Then
								If Not invocationID.FactIDs Is Nothing AndAlso invocationID.FactIDs.ContainsKey(factID) Then
									IsOkToInvoke = True
								End If
							End If
							invocationID = Nothing
						Else
							IsOkToInvoke = True
							'Assume multicast
						End If
					Catch
						' If inspecting the target fails, the handler is called anyway.
						IsOkToInvoke = True
					End Try

					If IsOkToInvoke Then
						handler.Invoke(Me, args)
					End If

				Next

			Catch
			End Try
		Catch
		End Try
	End Sub

	Public Overridable Sub Save(ByRef item As IDataItem) Implements IDataItemCollection.Save
		' The index is found before saving so the ListChanged type can be chosen afterwards: -1
		' means the item was new.
		Dim foundIndex As Integer = _internalCollection.GetIndex(CType(item, T))
		Dim oldFact As IDataItem = Nothing
		' The stored item is read before the save replaces it, so FactChanged carries both the old
		' and the new state.
		oldFact = _internalCollection(item.ID)
		Me.IsDirty = True
		_internalCollection.Save(CType(item, T))
		RaiseChangedEvents(oldFact, item, FactChangedAction.Save)
		' An open copy being edited under the same ID is refreshed by a Serialize/Deserialize
		' round trip rather than swapped out, so whoever holds it keeps the same object.
		If itemsBeingEditedCache.ContainsKey(item.ID) Then
			itemsBeingEditedCache(item.ID).Deserialize(item.Serialize)
		End If
		' A new item is reported at the last index. For example, saving a new item into 3 items
		' makes Count 4 and reports index 3.
		If foundIndex = -1 Then
			OnListChanged(New ListChangedEventArgs(ListChangedType.ItemAdded, Me.Count - 1))
		Else
			OnListChanged(New ListChangedEventArgs(ListChangedType.ItemChanged, foundIndex))
		End If
	End Sub

	Public Overridable Function Serialize() As String Implements IDataItemCollection.Serialize
		Dim Stream As System.IO.Stream = New System.IO.MemoryStream(1024)
		Serialize(Stream)
		' The stream overload leaves the position at the end, so it is rewound before reading the
		' text back.
		Stream.Position = 0
		Dim client As New System.IO.StreamReader(Stream)
		Dim retval As String = client.ReadToEnd
		' Only these two exact declaration forms are stripped, so the result can be embedded as a
		' fragment in another document.
		retval = retval.Replace("<?xml version=""1.0""?>", "")
		Return retval.Replace("<?xml version=""1.0"" encoding=""utf-8""?>", "")

	End Function

	Public Overridable Sub Serialize(ByRef stream As System.IO.Stream) Implements IDataItemCollection.Serialize

		' The writer is only flushed, never disposed. Disposing a StreamWriter closes its stream,
		' and the string overload still reads that stream afterwards.
		Dim writer As New System.IO.StreamWriter(stream)
		writer.Write(String.Concat("<", GroupName))
		writer.Write(String.Concat(" ID=""", ID, """"))
		writer.Write(">")
		' The flush has to come before the items write straight to the underlying stream, or the
		' opening tag would end up after their XML. For GroupName "Rules" and ID "R1" the output
		' is wrapped as "Rules" with ID="R1".
		writer.Flush()

		Try
			' An exception from an item stops the loop and reaches the caller, so a plan is
			' never written cut short at the last item that serialized.
			For Each item As T In _internalCollection
				item.Serialize(stream)
			Next

		Catch ex As Exception
			Throw
		End Try

		' The closing tag is written only if every item serialized without throwing.
		writer.Write(String.Concat("</", GroupName, ">"))
		writer.Flush()
	End Sub


	Public Overridable Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
		Dim arr As T() = CType(array, T())
		_internalCollection.CopyTo(arr, index)
		array = arr
	End Sub

	Public Overridable ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
		Get
			Return _internalCollection.Count
		End Get
	End Property

	Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
		Get
			Return False
		End Get
	End Property

	Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
		Get
			Return Nothing
		End Get
	End Property

	Public Function GetEnumerator() As System.Collections.IEnumerator Implements IEnumerable.GetEnumerator
		' The data group is read once here, so items enumerated after an ID change still carry the
		' group that was current when enumeration began.
		Return New DataItemCollectionEnumerator(_internalCollection, AddressOf InitializeHandlers, GetDataGroupEnum)
	End Function

	Public Overridable Function Add() As IDataItem Implements IDataItemCollection.Add
		Dim retval As IDataItem
		' Only this Add overload sets IsDirty and calls BeginEdit; Add(key) does neither.
		Me.IsDirty = True
		retval = _internalCollection.Add()
		InitializeHandlers(retval)
		' The new item is put into edit mode before listeners are told about it.
		retval.BeginEdit()
		OnListChanged(New ListChangedEventArgs(ListChangedType.ItemAdded, Me.Count - 1))
		RaiseChangedEvents(Nothing, retval, FactChangedAction.Add)
		Return retval
	End Function

	Public Overridable Function Add(ByVal key As String) As IDataItem Implements IDataItemCollection.Add
		Dim retval As IDataItem = _internalCollection.Add(key)
		InitializeHandlers(retval)
		OnListChanged(New ListChangedEventArgs(ListChangedType.ItemAdded, Me.Count - 1))
		RaiseChangedEvents(Nothing, retval, FactChangedAction.Add)
		Return retval
	End Function

	Public Overridable Property ID() As String Implements IFactCollection.ID
		Get
			Return _ID
		End Get
		Set(ByVal Value As String)
			_ID = Value
		End Set
	End Property


	''' <summary>
	''' Built lazily and rebuilt when ID has changed. For example, after ID goes from "A" to "B",
	''' the next call returns a new DataGroupEnum("B").
	''' </summary>
	Public Function GetDataGroupEnum() As DataGroupEnum Implements IDataItemCollection.GetDataGroupEnum
		If _dataGroupEnum Is Nothing Then
			_dataGroupEnum = New DataGroupEnum(_ID)
		Else
			If _dataGroupEnum.ID <> _ID Then
				_dataGroupEnum = New DataGroupEnum(_ID)
			End If
		End If

		Return _dataGroupEnum
	End Function


	Public Overridable Function Contains(ByVal key As String) As Boolean Implements IFactCollection.Contains
		Return _internalCollection.Contains(key)
	End Function

	Public Property UseFactChangedEvent() As Boolean Implements IFactCollection.UseFactChangedEvent
		Get
			Return _useFactChangedEvent
		End Get
		Set(ByVal Value As Boolean)
			_useFactChangedEvent = Value
		End Set
	End Property

	Private Sub Save(ByVal fact As Renvetro.Fact.IFact) Implements IFactCollection.Save
		' MyClass calls this class's own Save even if a derived class overrides Save.
		MyClass.Save(DirectCast(fact, IDataItem))
	End Sub

#Region " ListChanged Region "


	''' <summary>
	''' ListChanged is private, so callers reach it only through IBindingList.ListChanged; derived
	''' classes can override this method to intercept notifications.
	''' </summary>
	Protected Overridable Sub OnListChanged(ByVal ev As ListChangedEventArgs)
		RaiseEvent ListChanged(Me, ev)
	End Sub

	Public Function Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
		Dim item As T = DirectCast(value, T)
		'Do some processing here
		Me.Add(item)
		Return IndexOf(item)
	End Function

	''' <summary>
	''' Raises only the list reset; no FactChanged event is sent for the removed items.
	''' </summary>
	Public Sub Clear() Implements System.Collections.IList.Clear
		_internalCollection.Clear()
		OnListChanged(resetEvent)

	End Sub

	Private Function System_Collections_IList_Contains(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains
		Return _internalCollection.Contains(DirectCast(value, T))
	End Function

	Public Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
		' The item is reported as added at the given position; no FactChanged event is raised.
		_internalCollection.Insert(index, DirectCast(value, T))
		OnListChanged(New ListChangedEventArgs(ListChangedType.ItemAdded, index))
	End Sub

	Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
		Get
			Return False
		End Get
	End Property

	Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
		Get
			Return False
		End Get
	End Property

	Private Property System_Collections_IList_Item(ByVal index As Integer) As Object Implements System.Collections.IList.Item
		Get
			' Unlike Item(index), this getter does not stamp the data group or attach handlers.
			Return _internalCollection(index)
		End Get
		Set(ByVal Value As Object)
			Item(index) = CType(Value, IDataItem)
		End Set
	End Property

	Public Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove
		' The index is taken before removal for the ItemDeleted notice, and the removed object
		' itself is sent as the old fact.
		Dim index As Integer = _internalCollection.GetIndex(value)
		_internalCollection.Remove(value)
		OnListChanged(New ListChangedEventArgs(ListChangedType.ItemDeleted, index))
		RaiseChangedEvents(DirectCast(value, IFact), Nothing, FactChangedAction.Remove)
	End Sub

	Private Sub System_Collections_IList_RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
		' This path raises only ListChanged, with no FactChanged event.
		_internalCollection.Remove(index)
		OnListChanged(New ListChangedEventArgs(ListChangedType.ItemDeleted, index))
	End Sub

#End Region

#Region " ICollection.Of(T).  Region "

	Private Sub System_Collections_Generic_ICollection_Of_T_Clear() Implements System.Collections.Generic.ICollection(Of T).Clear
		Clear()
	End Sub
	Private Sub System_Collections_Generic_ICollection_Of_T_CopyTo(ByVal array() As T, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of T).CopyTo
		_internalCollection.CopyTo(array, arrayIndex)
	End Sub
	Private ReadOnly Property System_Collections_Generic_ICollection_Of_T_IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of T).IsReadOnly
		Get
			Return Me.IsReadOnly

		End Get
	End Property

#End Region

#Region " IEnumerable(Of T). Region "

	Private Function System_Collections_Generic_IEnumerable_Of_T_GetEnumerator() As System.Collections.Generic.IEnumerator(Of T) Implements System.Collections.Generic.IEnumerable(Of T).GetEnumerator
		Return New DataItemCollectionEnumerator(_internalCollection, AddressOf InitializeHandlers, GetDataGroupEnum)
	End Function

#End Region

#Region " IList(Of T). Region "

	Private Function System_Collections_Generic_IList_Of_T_IndexOf(ByVal item As T) As Integer Implements System.Collections.Generic.IList(Of T).IndexOf
		Return IndexOf(item)
	End Function

	Private Sub System_Collections_Generic_IList_Of_T_Insert(ByVal index As Integer, ByVal item As T) Implements System.Collections.Generic.IList(Of T).Insert
		Insert(index, item)
	End Sub

	Private Sub System_Collections_Generic_IList_Of_T_RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of T).RemoveAt
		RemoveAt(index)
	End Sub

	Private Property System_Collections_Generic_IList_Of_T_Item(ByVal index As Integer) As T Implements System.Collections.Generic.IList(Of T).Item
		Get
			' Goes through the non-generic getter, so these items are not stamped either.
			Return CType(System_Collections_IList_Item(index), T)
		End Get
		Set(ByVal Value As T)
			Item(index) = Value
		End Set
	End Property

#End Region

#Region " IBindingList.  Region "

	Public ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
		Get
			Return True
		End Get

	End Property

	Public ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
		Get
			Return True
		End Get
	End Property


	Public ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
		Get
			Return True
		End Get
	End Property

	Public ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
		Get
			Return False
		End Get
	End Property


#Region " Unsupported Methods and Properties. Region "

	Public ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
		Get
			'THIS MUST BE SET TO FALSE OR IT BREAKS THE BINDINGSOURCE:DATAGRID THING WE WROTE FOR RULES
			Return False
		End Get
	End Property

	Public ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
		Get
			Return True
		End Get
	End Property

	Public ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
		Get
			' The sorting members all throw, which matches SupportsSorting returning False.
			Throw New System.NotSupportedException
		End Get
	End Property


	Public ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
		Get
			Throw New System.NotSupportedException
		End Get
	End Property

	Public ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
		Get
			Throw New System.NotSupportedException
		End Get
	End Property

	Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex
		Throw New System.NotSupportedException
	End Sub

	Public Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort
		Throw New System.NotSupportedException
	End Sub

	Public Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find
		Throw New System.NotSupportedException
	End Function

	Public Sub RemoveIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.RemoveIndex
		Throw New System.NotSupportedException
	End Sub

	Public Sub RemoveSort() Implements System.ComponentModel.IBindingList.RemoveSort
		Throw New System.NotSupportedException
	End Sub

#End Region

#End Region

#Region " ITypedList. Region "


	Public ReadOnly Property RaisesItemChangedEvents() As Boolean Implements System.ComponentModel.IRaiseItemChangedEvents.RaisesItemChangedEvents
		Get
			Return True
		End Get
	End Property

	Public Function GetItemProperties(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ITypedList.GetItemProperties
		Dim retval As PropertyDescriptorCollection = Nothing
		' Nothing means the binder wants the item type's own properties; otherwise only the first
		' accessor is used, and the properties of its type are returned, for example a child list
		' reached through a property of T.
		If listAccessors Is Nothing Then
			retval = properties
		Else
			retval = System.Windows.Forms.ListBindingHelper.GetListItemProperties(listAccessors(0).PropertyType)
		End If
		Return retval
	End Function

	Public Function GetListName(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As String Implements System.ComponentModel.ITypedList.GetListName
		' The list is named after the item type, for example "RuleItem" in the rule collection.
		Return GetType(T).Name
	End Function

#End Region

#Region " Node Add Region "
	Public Sub Merge(ByVal dataItem As Renvetro.Data.IDataItem) Implements Renvetro.Data.IDataItemCollection.Merge
		' A BeforeMergeItem handler can set Cancel to skip the item.
		Dim args As New MergeItemEventArgs(dataItem, GetDataGroupEnum())
		RaiseEvent BeforeMergeItem(Me, args)
		If Not args.Cancel Then
			' An item whose ID already exists goes through Save and is reported as changed;
			' otherwise it goes to Add.
			If Me.Contains(dataItem.ID) Then
				Me.Save(dataItem)
			Else
				Me.Add(CType(dataItem, T))
			End If
		End If
	End Sub

	''' <summary>
	''' Each incoming item goes through the single-item Merge, so BeforeMergeItem fires once per
	''' item.
	''' </summary>
	Public Sub Merge(ByVal dataItems As Renvetro.Data.IDataItemCollection) Implements Renvetro.Data.IDataItemCollection.Merge
		Dim item As IDataItem
		For Each item In dataItems
			Me.Merge(item)
		Next
	End Sub


#End Region


#Region " IsDirty "

	''' <summary>
	''' Set by Add(), Save and Remove(key); only this setter clears it.
	''' </summary>
	Public Property IsDirty() As Boolean Implements IDataItemCollection.IsDirty

		Get
			Return _isdirty
		End Get

		Set(ByVal Value As Boolean)
			_isdirty = Value
		End Set

	End Property

#End Region

#Region " Nested type: DataItemCollectionEnumerator "

	''' <summary>
	''' Walks the live inner collection by position and stamps each item as it is read, in the same
	''' way as Item(index).
	''' </summary>
	Private Class DataItemCollectionEnumerator
		Implements IEnumerator(Of T)
		''' <summary>
		''' Starts before the first item, so Current is only valid after MoveNext returns True.
		''' </summary>
		Private cursor As Integer = -1
		Private _XMLCollection As XMLKeyedCollection(Of T)
		Private _initializeHandlers As InitializeHandlersDelegate
		Private _dataGroup As DataGroupEnum

		Public Sub New(ByRef xmlCollection As XMLKeyedCollection(Of T), ByVal initializeHandlers As InitializeHandlersDelegate, ByVal dataGroup As DataGroupEnum)
			_XMLCollection = xmlCollection
			_initializeHandlers = initializeHandlers
			_dataGroup = dataGroup
		End Sub

		Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
			Get
				Dim retval As T = _XMLCollection(cursor)
				retval.DataGroup = _dataGroup
				_initializeHandlers(retval)
				Return retval
			End Get
		End Property

		Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
			' Count is read on every call, so changes to the collection during enumeration are
			' seen. With 2 items the cursor goes -1 to 0 to 1, and the third call returns False.
			If cursor < _XMLCollection.Count - 1 Then
				cursor += 1
				Return True
			Else
				Return False
			End If
		End Function

		Public Sub Reset() Implements System.Collections.IEnumerator.Reset
			cursor = -1
		End Sub

#Region " IEnumerator(Of T) Members "

		Private ReadOnly Property Current1() As T Implements System.Collections.Generic.IEnumerator(Of T).Current
			Get
				Dim retval As T = _XMLCollection(cursor)
				retval.DataGroup = _dataGroup
				_initializeHandlers(retval)
				Return retval
			End Get
		End Property

#End Region

#Region "IDisposable Support "
		Private disposedValue As Boolean = False        ' To detect redundant calls

		'IDisposable
		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			' There is nothing to release; only the flag is recorded.
			If Not Me.disposedValue Then
			End If
			Me.disposedValue = True
		End Sub

		' This code added by Visual Basic to correctly implement the disposable pattern.
		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

#End Region

		''' <summary>
		''' The ByRef parameter matches InitializeHandlers, so AddressOf InitializeHandlers can be
		''' passed in.
		''' </summary>
		Public Delegate Sub InitializeHandlersDelegate(ByRef item As IDataItem)

	End Class

#End Region

End Class
