' Base for the style-sheet parser states. Each subclass supplies a shared list of StateMatchRule
' successors, and this class tests input against that list and builds the next state.
' IsTransitionAvailable records the first matching rule and its Match, and Transition reuses that
' record, so calling them in that order avoids matching twice. The next state is created by
' reflection from the rule's type, with the regex's first captured group as its constructor
' argument.
#Region " Imports "

Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Constant
Imports System.Text.RegularExpressions
#End Region

Namespace Entity

<Serializable()> Public MustInherit Class StyleStateBase
    Implements IDocState

#Region " Properties "

    Public MustOverride Property MatchRules() As List(Of StateMatchRule) Implements IDocState.MatchRules

#End Region

#Region " Fields "
    Private _MatchContent As String
    ''' <summary>
    ''' The winning match and rule are set by IsTransitionAvailable and never cleared, so a later
    ''' Transition builds from the last successful match even if its Content argument differs.
    ''' </summary>
    Private _WinningMatch As Match
    Private _WinningMatchRule As StateMatchRule
#End Region

#Region " Construction "

    Public MustOverride Function Accept(ByVal visitor As IStyleStateVisitor) As Boolean


    Sub New(ByVal MatchContent As String)
        _MatchContent = MatchContent
    End Sub

#End Region

#Region " Methods and Functions "
    ''' <summary>
    ''' Rules are tried in list order, and the first whose Match has more than one group wins. Group
    ''' 1 later becomes the new state's content, so each pattern is expected to capture it.
    ''' </summary>
    Public Function IsTransitionAvailable(ByVal Content As String) As Boolean Implements IDocState.IsTransitionAvailable
        For Each t As StateMatchRule In MatchRules
            Dim m As Match = t.ToRegex.Match(Content)
            If m.Groups.Count > 1 Then
                _WinningMatch = m
                _WinningMatchRule = t
                Return True
            End If
        Next
        Return False
    End Function

    Public Function Transition(ByVal Content As String) As Renvetro.TSD.Interfaces.IDocState Implements Renvetro.TSD.Interfaces.IDocState.Transition
        ' With no recorded winner, each regex is run again (twice for the one that matches) and
        ' the first matching type is created. With a recorded winner, Content is ignored. The
        ' result is Nothing when no rule matches. For example, if a rule's pattern captures "h1"
        ' in group 1, the result is a new instance of that rule's type constructed with "h1".
        If _WinningMatchRule Is Nothing Then
            For Each t As StateMatchRule In MatchRules
                If t.ToRegex.Match(Content).Groups.Count > 1 Then
                    Dim tArgs() As Object = {t.ToRegex.Match(Content).Groups(1).ToString}
                    ' CreateInstance picks the constructor that takes one String, which each style
                    ' state class declares as Sub New(ByVal MatchContent As String).
                    Return Activator.CreateInstance(t.IDocumentType, tArgs)
                End If
            Next
        Else
            Dim tArgs() As Object = {_WinningMatch.Groups(1).ToString}
            Return Activator.CreateInstance(_WinningMatchRule.IDocumentType, tArgs)
        End If
        Return Nothing

    End Function
#End Region

#Region " Properties "

    ''' <summary>
    ''' Returns and stores the content exactly as given to the constructor or setter; subclasses may
    ''' override it.
    ''' </summary>
    Overridable Property MatchContent() As String Implements IDocState.MatchContent
        Get
            Return _MatchContent
        End Get
        Set(ByVal Value As String)
            _MatchContent = Value
        End Set
    End Property




#End Region

End Class
End Namespace
