' Pairs a state type with the regular expression pattern that recognises the text leading into
' that state, for both document-tag states and style states. Each state's shared list of these
' rules is how the state machine finds successors: a rule's regex is matched against the input
' and, on success, a new instance of its IDocumentType is created. The constructor picks the
' pattern from the StateMatchRules constants according to the type. The compiled Regex is built
' lazily and cached on the rule.
#Region " Imports "

Imports Renvetro.TSD.Entity.DocStateEntity
Imports Renvetro.TSD.Entity.StyleStateEntity
Imports Renvetro.TSD.Constant

Imports System.Text.RegularExpressions
#End Region

Namespace Entity
<Serializable()> Public Class StateMatchRule

#Region " Properties "
    Public IDocumentType As Type
    Public MatchRule As String
#End Region

#Region " Construction "
    ''' <summary>
    ''' A type not listed here leaves MatchRule as Nothing, and ToRegex would then throw because the
    ''' Regex constructor rejects a null pattern. ContentState and TagNameState share the
    ''' Name_Content pattern, and StartDocumentState shares Open_Tag with OpenTagState, so each pair
    ''' is matched by identical text.
    ''' </summary>
    Sub New(ByVal iDocumentType As Type)


        If iDocumentType Is GetType(OpenTagState) Then
            MatchRule = StateMatchRules.Open_Tag
        ElseIf iDocumentType Is GetType(AttributeState) Then
            MatchRule = StateMatchRules.Attribute
        ElseIf iDocumentType Is GetType(CloseTagState) Then
            MatchRule = StateMatchRules.Close_Tag
        ElseIf iDocumentType Is GetType(ContentState) Then
            MatchRule = StateMatchRules.Name_Content
        ElseIf iDocumentType Is GetType(EndCloseTagState) Then
            MatchRule = StateMatchRules.End_Close_Tag
        ElseIf iDocumentType Is GetType(StartCloseTagState) Then
            MatchRule = StateMatchRules.Start_Close_Tag
        ElseIf iDocumentType Is GetType(TagNameState) Then
            MatchRule = StateMatchRules.Name_Content
        ElseIf iDocumentType Is GetType(StartDocumentState) Then
            MatchRule = StateMatchRules.Open_Tag
            ' Style States
        ElseIf iDocumentType Is GetType(AttributeCloseSequenceState) Then
            MatchRule = StateMatchRules.Attribute_Close_Sequence
        ElseIf iDocumentType Is GetType(AttributeListDelimeterState) Then
            MatchRule = StateMatchRules.Attribute_List_Delimeter
        ElseIf iDocumentType Is GetType(AttributeNameState) Then
            MatchRule = StateMatchRules.Attribute_Name
        ElseIf iDocumentType Is GetType(AttributeNameValueDelimeterState) Then
            MatchRule = StateMatchRules.Attribute_Name_Value_Delimeter
        ElseIf iDocumentType Is GetType(AttributeValueState) Then
            MatchRule = StateMatchRules.Attribute_Value
        ElseIf iDocumentType Is GetType(ClassedTagNameState) Then
            MatchRule = StateMatchRules.Classed_Tag_Name
        ElseIf iDocumentType Is GetType(CloseAttributeBlockState) Then
            MatchRule = StateMatchRules.Close_Attribute_Block
        ElseIf iDocumentType Is GetType(OpenAttributeBlockState) Then
            MatchRule = StateMatchRules.Open_Attribute_Block
        ElseIf iDocumentType Is GetType(StyleTagNameState) Then
            MatchRule = StateMatchRules.Style_Tag_Name
        ElseIf iDocumentType Is GetType(ClassNameState) Then
            MatchRule = StateMatchRules.Style_Class_Name
        End If
        ' Transitions pass this type to Activator.CreateInstance with one String argument, so any
        ' type used here needs a constructor taking a single String.
        Me.IDocumentType = iDocumentType

    End Sub

    ''' <summary>
    ''' Cache for ToRegex; it stays Nothing until the first call.
    ''' </summary>
    Private _regex As Regex
#End Region

#Region " Methods and Functions "

    ''' <summary>
    ''' The regex is compiled on first use and reused for the life of the rule, with matching done
    ''' case-insensitively. Changing MatchRule after the first call has no effect, because the
    ''' cached Regex is returned from then on.
    ''' </summary>
    Function ToRegex() As Regex
        If _regex Is Nothing Then
            _regex = New Regex(MatchRule, RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        End If
        Return _regex
    End Function

#End Region

End Class
End Namespace
