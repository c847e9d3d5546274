' Represents text between tags. It is created by reflection from the captured text, like the other
' states, and can lead to more content, to a closing tag or to a new opening tag.
Namespace Entity.DocStateEntity
<Serializable()> _
Public Class ContentState
    Inherits DocStateBase
    Private Shared _MatchRules As New System.Collections.Generic.List(Of StateMatchRule)
    Public Sub New(ByVal MatchContent As String)
        MyBase.New(MatchContent)
    End Sub
    ''' <summary>
    ''' ContentState is listed first, so whenever its pattern matches, consecutive text stays
    ''' content and the tag rules are not tried, because the base class stops at the first match.
    ''' </summary>
    Shared Sub New()
        _MatchRules.Add(New StateMatchRule(GetType(ContentState)))
        _MatchRules.Add(New StateMatchRule(GetType(StartCloseTagState)))
        _MatchRules.Add(New StateMatchRule(GetType(OpenTagState)))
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
        Return visitor.visitContentState(Me)
    End Function
End Class
End Namespace
