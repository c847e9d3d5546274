' Represents the start of an opening tag. It has a single rule, so the only state that can follow
' it is a tag name, and DocTag.Name later reads that text.
Namespace Entity.DocStateEntity
<Serializable()> _
Public Class OpenTagState
    Inherits DocStateBase
    Private Shared _MatchRules As New System.Collections.Generic.List(Of StateMatchRule)

    ''' <summary>
    ''' The base class calls this constructor by reflection, passing the captured text as its only
    ''' argument.
    ''' </summary>
    Public Sub New(ByVal MatchContent As String)
        MyBase.New(MatchContent)
    End Sub
    Shared Sub New()
        _MatchRules.Add(New StateMatchRule(GetType(TagNameState)))
    End Sub
    Public Overrides Property MatchRules() As System.Collections.Generic.List(Of StateMatchRule)
        Get
            Return _MatchRules
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of StateMatchRule))
            _MatchRules = value
        End Set
    End Property
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocStateVisitor) As Boolean
        Return visitor.visitOpenTagState(Me)
    End Function
End Class
End Namespace
