''' <summary>
''' Carries an item and the requested action from an UpdateDataItem event to its handlers, which
''' report back through Result. Result starts False, so TriggerItem.Remove sees False unless some
''' handler sets it. All three properties are writable, so handlers can also replace the item or the
''' action.
''' </summary>
<CLSCompliant(True)> Public Class UpdateDataItemEventArgs : Inherits EventArgs

    Private _item As IDataItem

    Public Sub New(ByVal item As IDataItem, ByVal action As UpdateDataItemAction)
        _item = item
        _action = action
    End Sub

    Public Property Item() As IDataItem
        Get
            Return _item
        End Get
        Set(ByVal value As IDataItem)
            _item = value
        End Set
    End Property

    Private _action As UpdateDataItemAction

    Public Property Action() As UpdateDataItemAction
        Get
            Return _action
        End Get
        Set(ByVal value As UpdateDataItemAction)
            _action = value
        End Set
    End Property

    Private _result As Boolean = False

    Public Property Result() As Boolean
        Get
            Return _result
        End Get
        Set(ByVal value As Boolean)
            _result = value
        End Set
    End Property

End Class
