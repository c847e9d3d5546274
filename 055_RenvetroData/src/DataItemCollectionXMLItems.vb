Imports System.ComponentModel
Imports Renvetro.Fact

''' <summary>
''' The typed list members of the XML collection, its fact collection view, and the
''' UpdateDataItem requests of the items read from it.
''' </summary>
Partial Public Class DataItemCollectionXML(Of T As {IDataItem})

#Region " Typed list "

	Private ReadOnly Property IDataItemCollectionTyped_Item(ByVal key As String) As T Implements IDataItemCollectionTyped(Of T).Item
		Get
			Return CType(Me.Item(key), T)
		End Get
	End Property

	Private ReadOnly Property ICollection_Of_T_Count() As Integer Implements System.Collections.Generic.ICollection(Of T).Count
		Get
			Return Me.Count
		End Get
	End Property

	''' <summary>
	''' Saves over the stored item with the same ID, or writes it as a new one.
	''' </summary>
	Public Sub Add(ByVal item As T) Implements System.Collections.Generic.ICollection(Of T).Add
		Dim dataItem As IDataItem = item
		Me.Save(dataItem)
	End Sub

	Public Function Contains(ByVal item As T) As Boolean Implements System.Collections.Generic.ICollection(Of T).Contains
		Return _internalCollection.Contains(item)
	End Function

	Public Function Remove(ByVal item As T) As Boolean Implements System.Collections.Generic.ICollection(Of T).Remove
		Return Me.Remove(item.ID)
	End Function

	Public Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
		Return _internalCollection.GetIndex(value)
	End Function

	Public Sub RemoveAt(ByVal index As Integer)
		System_Collections_IList_RemoveAt(index)
	End Sub

	Private Function AddNew() As Object Implements IBindingList.AddNew
		Return Me.Add()
	End Function

#End Region

#Region " IFactCollection "

	Private Function IFactCollection_Add() As IFact Implements IFactCollection.Add
		Return Me.Add()
	End Function

	Private Function IFactCollection_Add(ByVal key As String) As IFact Implements IFactCollection.Add
		Return Me.Add(key)
	End Function

	Private Property IFactCollection_Item(ByVal index As Integer) As IFact Implements IFactCollection.Item
		Get
			Return Me.Item(index)
		End Get
		Set(ByVal Value As IFact)
		End Set
	End Property

	Private Property IFactCollection_Item(ByVal key As String) As IFact Implements IFactCollection.Item
		Get
			Return Me.Item(key)
		End Get
		Set(ByVal Value As IFact)
		End Set
	End Property

#End Region

#Region " UpdateDataItem "

	''' <summary>
	''' Carries out what an item read from this collection asks for. Save writes it (a new ID
	''' is added); SaveOptimized writes it without change notices; SaveIfPresent writes it only
	''' when its ID is stored; Remove deletes it and answers through Result. An item added to
	''' the cache is kept in step with later saves of the same ID, and an item subscribed for
	''' refresh hears this collection's FactChanged.
	''' </summary>
	Private Sub NotifyUpdateDataItem(ByVal sender As Object, ByRef e As UpdateDataItemEventArgs)
		Dim item As IDataItem = e.Item
		If item Is Nothing Then Exit Sub

		Select Case e.Action
			Case UpdateDataItemAction.Save
				Me.Save(item)
				e.Result = True
			Case UpdateDataItemAction.SaveOptimized
				Me.IsDirty = True
				_internalCollection.Save(CType(item, T))
				e.Result = True
			Case UpdateDataItemAction.SaveIfPresent
				If Me.Contains(item.ID) Then
					Me.Save(item)
					e.Result = True
				End If
			Case UpdateDataItemAction.Remove
				If Me.Contains(item.ID) Then
					e.Result = Me.Remove(item.ID)
				End If
			Case UpdateDataItemAction.AddToCache
				itemsBeingEditedCache(item.ID) = CType(item, T)
			Case UpdateDataItemAction.RemoveFromCache
				itemsBeingEditedCache.Remove(item.ID)
			Case UpdateDataItemAction.AddHandlerNotifyFactChanged
				RemoveHandler Me.FactChanged, AddressOf item.NotifyFactChanged
				AddHandler Me.FactChanged, AddressOf item.NotifyFactChanged
			Case UpdateDataItemAction.RemoveHandlerNotifyFactChanged
				RemoveHandler Me.FactChanged, AddressOf item.NotifyFactChanged
		End Select
	End Sub

#End Region

End Class
