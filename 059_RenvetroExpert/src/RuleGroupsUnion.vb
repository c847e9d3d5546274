''' <summary>
''' Names a set of rule groups that UnionRuleCollections merges into one view. The shared ALLGROUPS
''' instance has no group list, and code recognizes it by reference and merges every held group
''' instead. Other instances list their member groups explicitly, and each is looked up by ID.
''' </summary>
Public Class RuleGroupsUnion
    Inherits RuleGroupEnum
    Public Shared ALLGROUPS As New RuleGroupsUnion(Nothing, "ALLGROUPS", "A union of all fact groups")
    Private _ruleGroups As RuleGroupEnum()
    Private _unionDescription As String

    Public Sub New(ByVal ruleGroups() As RuleGroupEnum, ByVal unionID As String, ByVal unionDescription As String)
        MyBase.New(unionID)
        _ruleGroups = ruleGroups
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

    Public ReadOnly Property RuleGroups() As RuleGroupEnum()
        Get
            Return _ruleGroups
        End Get
    End Property

End Class
