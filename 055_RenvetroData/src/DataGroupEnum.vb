''' <summary>
''' Names a data group by ID. DataGroupCollection looks the group up by this ID, and items and
''' outline nodes carry it to tell which group they belong to.
''' </summary>
<CLSCompliant(True)> _
Public Class DataGroupEnum
    Private _groupID As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal groupID As String)
        _groupID = groupID
    End Sub

    Public Property ID() As String
        Get
            Return _groupID
        End Get
        Set(ByVal Value As String)
            _groupID = Value
        End Set
    End Property

End Class
