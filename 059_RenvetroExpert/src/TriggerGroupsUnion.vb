''' <summary>
''' Names a set of trigger groups to view as one collection. The shared ALLGROUPS instance has no
''' group list and is recognized by reference in TriggerGroupCollection, which caches its view.
''' Other instances list their member groups explicitly.
''' </summary>
Public Class TriggerGroupsUnion
    Inherits TriggerGroupEnum
    Public Shared ALLGROUPS As New TriggerGroupsUnion(Nothing, "ALLGROUPS", "A union of all fact groups")
    Private _triggerGroups As TriggerGroupEnum()
    Private _unionDescription As String

    Public Sub New(ByVal triggerGroups() As TriggerGroupEnum, ByVal unionID As String, ByVal unionDescription As String)
        MyBase.New(unionID)
        _triggerGroups = triggerGroups
        _unionDescription = unionDescription
    End Sub

    Public Property UnionDescription() As String
        Get
            Return _unionDescription
        End Get
        Set(ByVal Value As String)
            _unionDescription = Value
        End Set
    End Property

    Public ReadOnly Property TriggerGroups() As TriggerGroupEnum()
        Get
            Return _triggerGroups
        End Get
    End Property

End Class
