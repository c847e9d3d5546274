''' <summary>
''' Holds a rule group's identifier. RuleGroupCollection looks groups up by this ID, and
''' RuleGroupsUnion extends it.
''' </summary>
Public Class RuleGroupEnum
    Private _groupID As String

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
