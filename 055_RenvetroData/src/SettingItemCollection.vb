''' <summary>
''' A collection of settings exposed through ISettingItemCollection. Add creates the item through
''' IDataItemCollection.Add with the given name, then sets its Value. Index access casts to
''' Collection(Of T), and key access uses the base indexer while assignment by key is ignored. Save
''' passes the item through an IDataItem variable, because ByRef needs that exact type, and hands
''' back whatever item Save leaves in it.
''' </summary>
Public Class SettingItemCollection(Of T As SettingItem)
    Inherits DataItemCollection(Of T)

    Implements ISettingItemCollection

    Private Function ISettingItemCollection_Add(ByVal name As String, ByVal value As Object) As SettingItem Implements ISettingItemCollection.Add
        Dim item As T = CType(DirectCast(Me, IDataItemCollection).Add(name), T)
        item.Value = value
        Return item
    End Function

    Private Property ISettingItemCollection_Item(ByVal index As Integer) As SettingItem Implements ISettingItemCollection.Item
        Get
            Return CType(Me, System.Collections.ObjectModel.Collection(Of T))(index)
        End Get
        Set(ByVal value As SettingItem)
            CType(Me, System.Collections.ObjectModel.Collection(Of T))(index) = CType(value, T)
        End Set
    End Property

    Private Property ISettingItemCollection_Item(ByVal key As String) As SettingItem Implements ISettingItemCollection.Item
        Get
            Return MyBase.Item(key)
        End Get
        Set(ByVal value As SettingItem)

        End Set
    End Property

    Private Sub ISettingItemCollection_Save(ByRef item As SettingItem) Implements ISettingItemCollection.Save
        Dim tmpItem As IDataItem = item
        Save(tmpItem)
        item = tmpItem
    End Sub
End Class
