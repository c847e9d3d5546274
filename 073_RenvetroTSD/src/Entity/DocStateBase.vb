Imports Renvetro.TSD.Interfaces
Namespace Entity
''' <summary>
''' Base for parser states: each state lists the states it may move to and keeps the text it
''' matched.
''' </summary>
<Serializable()> _
Public MustInherit Class DocStateBase
    Implements Interfaces.IDocState
    Private _MatchContent As String
    Private _WinningMatch As System.Text.RegularExpressions.Match
    Private _WinningMatchRule As StateMatchRule
    Public MustOverride Function Accept(ByVal visitor As Interfaces.IDocStateVisitor) As Boolean
    Public Sub New(ByVal MatchContent As String)
        _MatchContent = MatchContent
    End Sub
    'Description: Every state needs to know what it can transition into based on the current content, does the match
    Public Function IsTransitionAvailable(ByVal Content As String) As Boolean Implements Interfaces.IDocState.IsTransitionAvailable
        Dim stateMatchRegEx As System.Text.RegularExpressions.Match
        ' Rules are tried in list order and the first one that passes wins, so the order set in
        ' each shared constructor is the priority.
        For Each match As StateMatchRule In MatchRules
            stateMatchRegEx = match.ToRegex.Match(Content)
            'The group count is off, because group 0 is the content passed in to do the match on
            If stateMatchRegEx.Groups.Count > 1 Then
                ' Kept so the next Transition reuses this match instead of running the rules
                ' again.
                _WinningMatch = stateMatchRegEx
                _WinningMatchRule = match
                Return True
            End If
        Next
        Return False
    End Function
    'Description: State transitions based on their transition rules
    Public Function Transition(ByVal Content As String) As Interfaces.IDocState Implements Interfaces.IDocState.Transition
        Dim TransitionState As Interfaces.IDocState = Nothing
        If _WinningMatchRule Is Nothing Then ' Happens through recursion
            Dim stateMatchRegEx As System.Text.RegularExpressions.Match
            ' Without a prior IsTransitionAvailable the rules are matched here; Nothing is
            ' returned when no rule passes.
            For Each match As StateMatchRule In MatchRules
                stateMatchRegEx = match.ToRegex.Match(Content)
                If stateMatchRegEx.Groups.Count > 1 Then
                    ' Group 1 becomes the new state's MatchContent, so every target type needs a
                    ' public constructor taking one String.
                    Dim args As Object() = New Object() {stateMatchRegEx.Groups(1).ToString}
                    TransitionState = Activator.CreateInstance(match.IDocumentType, args)
                    Exit For
                End If
            Next
        Else
            Dim args As Object() = New Object() {_WinningMatch.Groups(1).ToString}
            TransitionState = Activator.CreateInstance(_WinningMatchRule.IDocumentType, args)
        End If
        ' Cleared so a later Transition cannot reuse a stale match from an earlier content string.
        _WinningMatch = Nothing
        _WinningMatchRule = Nothing
        Return TransitionState
    End Function
    'Abstract list, so every state can only transition to an available state
    Public MustOverride Property MatchRules() As System.Collections.Generic.List(Of StateMatchRule) Implements Interfaces.IDocState.MatchRules
    'Base class for the state
    Public Overridable Property MatchContent() As String Implements Interfaces.IDocState.MatchContent
        Get
            Return _MatchContent
        End Get
        Set(ByVal value As String)
            _MatchContent = value
        End Set
    End Property
End Class
End Namespace
