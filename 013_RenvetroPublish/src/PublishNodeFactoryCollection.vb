' Keys node factories by their ID. A second factory with the same ID cannot be added.
Imports System.Collections.ObjectModel
Public Class PublishNodeFactoryCollection
    Inherits KeyedCollection(Of String, IPublishNodeFactory)

    Protected Overrides Function GetKeyForItem(ByVal item As IPublishNodeFactory) As String
        Return item.ID
    End Function

End Class
