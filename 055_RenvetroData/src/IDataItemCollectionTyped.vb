''' <summary>
''' A data item collection seen as a list of its own item type, for binding and typed loops.
''' </summary>
Public Interface IDataItemCollectionTyped(Of T As IDataItem)
    Inherits IList(Of T), System.ComponentModel.IBindingList, System.ComponentModel.ITypedList, System.ComponentModel.IRaiseItemChangedEvents

    Default Overloads ReadOnly Property Item(ByVal key As String) As T


End Interface
