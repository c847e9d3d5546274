' AttributeState tests this state first after an attribute. Its next-state list matches
' CloseTagState's, so parsing goes on with a closing tag, a new opening tag or content, tried in
' that order.
Namespace Entity.DocStateEntity
<Serializable()> _
Public Class EndCloseTagState
    Inherits DocStateBase
    Private Shared _MatchRules As New System.Collections.Generic.List(Of StateMatchRule)

    Public Sub New(ByVal MatchContent As String)
        MyBase.New(MatchContent)
    End Sub
    ''' <summary>
    ''' The list is built once for the class and is tried top to bottom, and the first matching rule
    ''' chooses the next state.
    ''' </summary>
    Shared Sub New()
        _MatchRules.Add(New StateMatchRule(GetType(StartCloseTagState)))
        _MatchRules.Add(New StateMatchRule(GetType(OpenTagState)))
        _MatchRules.Add(New StateMatchRule(GetType(ContentState)))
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
        Return visitor.visitEndCloseTagState(Me)
    End Function

End Class
End Namespace
