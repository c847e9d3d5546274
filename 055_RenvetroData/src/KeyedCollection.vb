''' <summary>
''' String-keyed collection whose items are restricted to IDataItem.
''' </summary>
Public Class KeyedCollection(Of T As IDataItem)
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, T)

End Class
