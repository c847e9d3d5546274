' Represents one attribute inside a tag and splits its matched text at the first delimiter into a
' name part and a value part. The base constructor stores the raw text first, and then the parse
' runs. After an attribute, the base class tries the shared rules in list order to pick the next
' state: an end-close state, a close-tag state or another attribute.
Namespace Entity.DocStateEntity
<Serializable()> _
Public Class AttributeState
    Inherits DocStateBase
    Private _PreAttributeMatch As String = ""
    Private _PostAttributeMatch As String = ""
    Private Shared _MatchRules As New System.Collections.Generic.List(Of StateMatchRule)
    Private _AttributeDelimeter As String = "="
    Public ReadOnly Property PreAttributeMatch() As String
        Get
            Return _PreAttributeMatch.ToLower.Replace("""", "")
        End Get
    End Property
    Public Property PostAttributeMatch() As String
        Get
            Return _PostAttributeMatch.ToLower.Replace("""", "")
        End Get
        Set(ByVal value As String)
            _PostAttributeMatch = value.ToLower
        End Set
    End Property
    Public Property AttributeDelimiter() As String
        Get
            Return _AttributeDelimeter
        End Get
        Set(ByVal value As String)
            _AttributeDelimeter = value
        End Set
    End Property
    Public Sub New(ByVal MatchContent As String)
        MyBase.New(MatchContent)
        ParseAttributeMatch(MatchContent)
    End Sub
    Private Sub ParseAttributeMatch(ByVal matchContent As String)
        ' Field initializers run right after MyBase.New, so the delimiter is already "=" here, and
        ' changing AttributeDelimiter later does not re-split text that was already parsed. For
        ' src="a.png", delimiterLoc is 3, so the name is "src" and the stored value is "a.png"
        ' with its quotes, which the getter returns lower-cased as a.png. Without a delimiter both
        ' parts stay empty, and neither part is trimmed.
        Dim delimiterLoc As Integer = matchContent.ToString.IndexOf(_AttributeDelimeter) 'Delimiter
        If delimiterLoc > -1 Then
            _PreAttributeMatch = matchContent.ToString.Substring(0, delimiterLoc)
            _PostAttributeMatch = matchContent.ToString.Substring(delimiterLoc + 1, matchContent.ToString.Length - 1 - delimiterLoc)
        End If
    End Sub

    Shared Sub New()
        ' The base class takes the first rule whose match has a group beyond group 0, so
        ' EndCloseTagState is tested before CloseTagState and before another AttributeState.
        _MatchRules.Add(New StateMatchRule(GetType(EndCloseTagState)))
        _MatchRules.Add(New StateMatchRule(GetType(CloseTagState)))
        _MatchRules.Add(New StateMatchRule(GetType(AttributeState)))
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
        Return visitor.visitAttributeState(Me)
    End Function
End Class
End Namespace
