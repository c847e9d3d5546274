Imports System.ComponentModel
Imports Renvetro.Fact

''' <summary>
''' Item creation, list change notices and the UpdateDataItem requests of the items held in
''' memory.
''' </summary>
Partial Public Class DataItemCollection(Of T As IDataItem)

#Region " Add "

    ''' <summary>
    ''' A new T with a new unique ID, added at the end.
    ''' </summary>
    Public Overloads Function Add1() As IDataItem Implements IDataItemCollection.Add
        Return Add1(System.Guid.NewGuid.ToString.Replace("-", ""))
    End Function

    ''' <summary>
    ''' A new T with this key, added at the end. An existing key throws ArgumentException.
    ''' </summary>
    Public Overloads Function Add1(ByVal key As String) As IDataItem Implements IDataItemCollection.Add
        Dim item As T = Activator.CreateInstance(Of T)()
        item.ID = key
        Me.Add(item)
        Return item
    End Function

    Private ReadOnly Property IDataItemCollectionTyped_Item(ByVal key As String) As T Implements IDataItemCollectionTyped(Of T).Item
        Get
            Return MyBase.Item(key)
        End Get
    End Property

#End Region

#Region " List changes "

    Protected Overrides Function GetKeyForItem(ByVal item As T) As String
        Return item.ID
    End Function

    ''' <summary>
    ''' New items report their UpdateDataItem requests here, and bound lists and fact
    ''' listeners hear of the addition.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
        MyBase.InsertItem(index, item)
        Dim dataItem As IDataItem = item
        InitializeHandlers(dataItem)
        dataItem.DataGroup = GetDataGroupEnum()
        OnListChanged(New ListChangedEventArgs(ListChangedType.ItemAdded, index))
        Me.OnRaiseChangedEvents(Nothing, item, FactChangedAction.Add)
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As T)
        MyBase.SetItem(index, item)
        Dim dataItem As IDataItem = item
        InitializeHandlers(dataItem)
        OnListChanged(New ListChangedEventArgs(ListChangedType.ItemChanged, index))
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim item As IDataItem = MyBase.Item(index)
        RemoveHandler item.UpdateDataItem, AddressOf Me.NotifyUpdateDataItem
        MyBase.RemoveItem(index)
        OnListChanged(New ListChangedEventArgs(ListChangedType.ItemDeleted, index))
    End Sub

    Protected Overrides Sub ClearItems()
        For Each item As IDataItem In Me
            RemoveHandler item.UpdateDataItem, AddressOf Me.NotifyUpdateDataItem
        Next
        MyBase.ClearItems()
        OnListChanged(resetEvent)
    End Sub

#End Region

#Region " UpdateDataItem "

    ''' <summary>
    ''' Carries out what an item asks for: save (added when its key is new), remove, and
    ''' subscribing it to the changes of this collection for refresh.
    ''' </summary>
    Private Sub NotifyUpdateDataItem(ByVal sender As Object, ByRef e As UpdateDataItemEventArgs)
        Dim item As IDataItem = e.Item
        If item Is Nothing Then Exit Sub
        Me.IsDirty = Me.IsDirty OrElse e.Action = UpdateDataItemAction.Save OrElse e.Action = UpdateDataItemAction.Remove

        Select Case e.Action
            Case UpdateDataItemAction.Save, UpdateDataItemAction.SaveOptimized
                If MyBase.Contains(item.ID) Then
                    Me.Save(item)
                Else
                    Me.Add(CType(item, T))
                End If
                e.Result = True
            Case UpdateDataItemAction.SaveIfPresent
                If MyBase.Contains(item.ID) Then
                    Me.Save(item)
                    Me.IsDirty = True
                    e.Result = True
                End If
            Case UpdateDataItemAction.Remove
                e.Result = DirectCast(Me, IDataItemCollection).Remove(item.ID)
            Case UpdateDataItemAction.AddHandlerNotifyFactChanged
                RemoveHandler Me.FactChanged, AddressOf item.NotifyFactChanged
                AddHandler Me.FactChanged, AddressOf item.NotifyFactChanged
            Case UpdateDataItemAction.RemoveHandlerNotifyFactChanged
                RemoveHandler Me.FactChanged, AddressOf item.NotifyFactChanged
        End Select
    End Sub

#End Region

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                For Each item As IDataItem In Me
                    RemoveHandler item.UpdateDataItem, AddressOf Me.NotifyUpdateDataItem
                Next
            End If
        End If
        Me.disposedValue = True
    End Sub

End Class
