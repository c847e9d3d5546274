' Style parser state after the delimiter between values in a list; the only successor is another
' attribute value, so any other text makes Transition return Nothing.
Namespace Entity.StyleStateEntity
<Serializable()> Public Class AttributeListDelimeterState
    Inherits StyleStateBase


#Region " Properties "
    ''' <summary>
    ''' One list shared across all instances; replacing it through MatchRules affects every
    ''' instance.
    ''' </summary>
    Private Shared _MatchRules As List(Of StateMatchRule)

#End Region

#Region " Construction "
    ''' <summary>
    ''' Built once per type, with the pattern chosen by StateMatchRule from AttributeValueState.
    ''' </summary>
    Shared Sub New()
        _MatchRules = New List(Of StateMatchRule)
        _MatchRules.Add(New StateMatchRule(GetType(AttributeValueState)))
    End Sub

    Sub New(ByVal MatchContent As String)
        MyBase.New(MatchContent)
    End Sub
#End Region

#Region " Methods and Functions "


    Public Overrides Property MatchRules() As System.Collections.Generic.List(Of Renvetro.TSD.Entity.StateMatchRule)
        Get
            Return _MatchRules
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of Renvetro.TSD.Entity.StateMatchRule))
            _MatchRules = value
        End Set
    End Property

    Public Overrides Function Accept(ByVal visitor As Interfaces.IStyleStateVisitor) As Boolean
        Return visitor.visitAttributeListDelimeterState(Me)
    End Function

#End Region

End Class
End Namespace
