' Represents the parser state reached once a tag opening has been read, and holds the tag name in
' lower case. Its shared rule list decides which states may follow it: a close tag, an end-close
' tag or an attribute, listed in that order. Visitors receive it through Accept, which dispatches
' to visitTagNameState.
#Region " Imports "

Imports Renvetro.TSD.Entity.DocStateEntity

#End Region

Namespace Entity.DocStateEntity
''' <summary>
''' State after a Tag has been initiated
'''     <d:someTag
'''     <someTag
'''     <
''' </summary>
<Serializable()> Public Class TagNameState
    Inherits DocStateBase


#Region " Properties "
    ''' <summary>
    ''' Shared by every instance, so assigning a new list through MatchRules changes the successors
    ''' of all TagNameState objects at once.
    ''' </summary>
    Private Shared _MatchRules As List(Of StateMatchRule)

#End Region

#Region " Construction "
    Shared Sub New()
        _MatchRules = New List(Of StateMatchRule)
        _MatchRules.Add(New StateMatchRule(GetType(CloseTagState)))
        _MatchRules.Add(New StateMatchRule(GetType(EndCloseTagState)))
        _MatchRules.Add(New StateMatchRule(GetType(AttributeState)))
    End Sub

    Sub New(ByVal MatchContent As String)
        MyBase.New(MatchContent)
    End Sub


#End Region

#Region " Methods and Functions "


    Public Overrides Property MatchContent() As String
        Get
            ' Lower-casing on both read and write lets later name comparisons ignore how the tag
            ' was typed; a Nothing value makes either accessor throw on ToLower.
            Return MyBase.MatchContent.ToLower
        End Get
        Set(ByVal value As String)
            MyBase.MatchContent = value.ToLower
        End Set
    End Property


    Public Overrides Property MatchRules() As System.Collections.Generic.List(Of Renvetro.TSD.Entity.StateMatchRule)
        Get
            Return _MatchRules
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of Renvetro.TSD.Entity.StateMatchRule))
            _MatchRules = value
        End Set
    End Property

    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocStateVisitor) As Boolean
        Return visitor.visitTagNameState(Me)
    End Function

#End Region

End Class
End Namespace
