Imports Renvetro.Data.Command
Imports Renvetro.Data


''' <summary>
''' Implemented by components that work on one IDataItem, exposed through DataItem.
''' </summary>
Public Interface IDataItemConsumer


    ''' <summary>
    ''' Gets/Sets the data item.
    ''' </summary>
    Property DataItem() As Renvetro.Data.IDataItem


End Interface
