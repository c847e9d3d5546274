Namespace Interfaces
''' <summary>
''' Interface to scan HTML strings and resolve State Machine transitions.
''' </summary>
Public Interface IDocState

    ''' <summary>
    ''' Contains state rules.
    ''' </summary>
    Property MatchRules() As List(Of Renvetro.TSD.Entity.StateMatchRule)

    ''' <summary>
    ''' The text this state matched. The test-plan visitor strips double quotes from it before
    ''' writing and comparing it.
    ''' </summary>
    Property MatchContent() As String

    ''' <summary>
    ''' Checks availability of transition and returns IDocState if transition is available.
    ''' </summary>
    ''' <param name="Content">String to check.</param>
    ''' <returns>IDocState if transition is available.</returns>
    Function Transition(ByVal Content As String) As IDocState

    ''' <summary>
    ''' Checks availability of transition.
    ''' </summary>
    ''' <param name="Content">String to check.</param>
    Function IsTransitionAvailable(ByVal Content As String) As Boolean
End Interface
End Namespace
