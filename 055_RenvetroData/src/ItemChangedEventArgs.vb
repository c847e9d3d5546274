''' <summary>
''' Describes the item changed event arguments
''' </summary>
Public Class ItemChangedEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Stores the replacement item and the previous item as given, with no check for Nothing. Both
    ''' stay settable afterwards through the properties.
    ''' </summary>
    Public Sub New(ByVal newItem As IDataItem, ByVal oldItem As IDataItem)
        MyBase.New()
        _newItem = newItem
        _oldItem = oldItem
    End Sub

    Private _newItem As IDataItem
    Public Property NewItem() As IDataItem
        Get
            Return _newItem
        End Get
        Set(ByVal Value As IDataItem)
            _newItem = Value
        End Set
    End Property

    Private _oldItem As IDataItem
    Public Property OldItem() As IDataItem
        Get
            Return _oldItem
        End Get
        Set(ByVal Value As IDataItem)
            _oldItem = Value
        End Set
    End Property


End Class
