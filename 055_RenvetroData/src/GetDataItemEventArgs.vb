''' <summary>
''' Asks a listener for the data item with this ID in this group. The listener puts it in Item.
''' </summary>
<CLSCompliant(True)> _
Public Class GetDataItemEventArgs
    Inherits EventArgs

    Private _id As String
    Private _groupID As String
    Private _item As IDataItem

    Public Sub New(ByVal id As String, ByVal groupID As String)
        _id = id
        _groupID = groupID
    End Sub

    Public ReadOnly Property ID() As String
        Get
            Return _id
        End Get
    End Property

    Public ReadOnly Property GroupID() As String
        Get
            Return _groupID
        End Get
    End Property

    Public Property Item() As IDataItem
        Get
            Return _item
        End Get
        Set(ByVal Value As IDataItem)
            _item = Value
        End Set
    End Property

End Class
