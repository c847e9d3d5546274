' The state where interpretation begins. A document may start with a tag or with content, and the
' tag rule is tried first, so text that matches both is read as a tag.
Namespace Entity.DocStateEntity
<Serializable()> _
Public Class StartDocumentState
    Inherits DocStateBase
    Private Shared _MatchRules As New System.Collections.Generic.List(Of StateMatchRule)
    Public Sub New(ByVal MatchContent As String)
        MyBase.New(MatchContent)
    End Sub
    ''' <summary>
    ''' The list is shared per class, so a replacement assigned through MatchRules affects every
    ''' StartDocumentState.
    ''' </summary>
    Shared Sub New()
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
        Return visitor.visitStartDocumentState(Me)
    End Function
End Class
End Namespace
