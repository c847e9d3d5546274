''' <summary>
''' Keyed collection of data items whose key is each item's ID.
''' </summary>
Public Class KeyedCollection(Of T As IDataItem)
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, T)

    Protected Overrides Function GetKeyForItem(ByVal item As T) As String
        Return item.ID
    End Function

End Class
