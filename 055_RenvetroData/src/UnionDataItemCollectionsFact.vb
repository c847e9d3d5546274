Imports Renvetro.Fact

''' <summary>
''' The fact collection view of the union: the same items, typed as facts.
''' </summary>
Partial Public Class UnionDataItemCollections(Of T As {IDataItemCollection})

    ''' <summary>
    ''' Returns the item made by the union's own parameterless Add, seen through IFact.
    ''' </summary>
    Private Function IFactCollection_Add() As IFact Implements IFactCollection.Add
        Return Me.Add()
    End Function

    Private Function IFactCollection_Add(ByVal key As String) As IFact Implements IFactCollection.Add
        Return Me.Add(key)
    End Function

    ''' <summary>
    ''' The getter reads by position through the union's typed indexer.
    ''' </summary>
    Private Property IFactCollection_Item(ByVal index As Integer) As IFact Implements IFactCollection.Item
        Get
            Return Me.Item(index)
        End Get
        Set(ByVal value As IFact)
        End Set
    End Property

    ''' <summary>
    ''' The getter reads by key through the union's typed indexer.
    ''' </summary>
    Private Property IFactCollection_Item(ByVal key As String) As IFact Implements IFactCollection.Item
        Get
            Return Me.Item(key)
        End Get
        Set(ByVal value As IFact)
        End Set
    End Property

    ''' <summary>
    ''' The fact is cast to IDataItem before the typed Save, so a fact that does not implement
    ''' IDataItem makes the cast throw InvalidCastException.
    ''' </summary>
    Private Sub IFactCollection_Save(ByVal fact As IFact) Implements IFactCollection.Save
        Me.Save(CType(fact, IDataItem))
    End Sub

End Class
