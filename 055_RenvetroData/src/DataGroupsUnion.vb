''' <summary>
''' A named set of data groups, seen as one collection. ALLGROUPS has no member list: its view
''' is built from whatever groups exist at that moment.
''' </summary>
<CLSCompliant(True)> _
Public Class DataGroupsUnion
    Inherits DataGroupEnum

    Public Shared ALLGROUPS As New DataGroupsUnion(Nothing, "ALLGROUPS", "A union of all data groups")

    Private _datagroups As DataGroupEnum()
    Private _unionDescription As String

    Public Sub New(ByVal dataGroups() As DataGroupEnum, ByVal unionID As String, ByVal unionDescription As String)
        MyBase.New(unionID)
        _datagroups = dataGroups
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

    Public ReadOnly Property Datagroups() As DataGroupEnum()
        Get
            Return _datagroups
        End Get
    End Property

End Class
