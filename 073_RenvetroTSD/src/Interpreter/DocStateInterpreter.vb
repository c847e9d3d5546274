Imports Renvetro.TSD.Collection
Imports Renvetro.TSD.Entity
Imports System.Text.RegularExpressions
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Constant

Namespace Interpreter

    ''' <summary>
    ''' Base class used to specify general format for interpreting structural meaning to 
    ''' a document.  This abstraction can be overridden with new strategies instantiated as defined.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DocStateInterpreter
        Implements IInterpreter

        ' A notification used to report the real-time progress of the interpreter
        Event ProgressNotification()

        Private _HasInterpreted As Boolean  ' Whether or not the interpret has been run
        Private _Corpus As String           ' The text string used as the basis for resolving stateflow
        Private _BaseState As IDocState     ' The start state in the state transition mechanism
        ''' <summary>
        ''' Nothing clears this collection, so every call to Interpret appends to it.
        ''' </summary>
        Private _DocStateCollection As New DocStateCollection

        ''' <summary>
        ''' Contains the meaningful sequence of document states used to infer 
        ''' structural meaning to the documents.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DocStates() As DocStateCollection
            Get
                Return _DocStateCollection
            End Get
        End Property

        ''' <summary>
        ''' The ASCII text being analyzed to obtain structural meaning.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Corpus() As String
            Get
                Return _Corpus
            End Get
            Set(ByVal Value As String)
                _Corpus = Value
            End Set
        End Property

        ''' <summary>
        ''' Initializes the DocStateInterpreter with the text to analyize and, 
        ''' of course, the start state.
        ''' </summary>
        ''' <param name="Corpus"></param>
        ''' <param name="StartState"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Corpus As String, ByVal StartState As IDocState)
            _BaseState = StartState
            _Corpus = Corpus                ' Initialize Corpus
        End Sub

        ''' <summary>
        ''' Validate the incoming text in order to weed out patterns  
        ''' that may contain "lookalike" state pattern affixes.  
        ''' The validation offered here is very general and works in the observed sample.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ValidateContent()
            Dim p As String
            ' Every exclusion pattern is replaced by a single space, ignoring case, so it cannot
            ' be taken for a state pattern.
            For Each p In StateMatchRules.Exclusion
                Dim reg As New Regex(p, RegexOptions.IgnoreCase)
                Corpus = reg.Replace(Corpus, " ")
            Next p
        End Sub

        ''' <summary>
        ''' The purpose of this method is to 'fix' content that most likely
        ''' was not transformed with character replacement by the HTMLCharacterService.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub MarkUpContent()
            ' Only &amp; is decoded here, and all other entities stay as they are.
            Corpus = Corpus.Replace("&amp;", "&")
        End Sub

        ''' <summary>
        ''' Overload in order to modify which initial state with which to start.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Function GetInitialState() As IDocState
            Return _BaseState
        End Function

        ''' <summary>
        ''' Overload in order to modify how failure to resolve state transition will be handled.
        ''' </summary>
        ''' <param name="corpusText"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Function StateFailureStrategy(ByVal corpusText As String) As String
            ' Drops the first character, so an unmatched position moves the loop forward by one.
            ' An override must shorten the text, or Interpret never ends.
            Return corpusText.Substring(1, corpusText.Length - 1)
        End Function

        ''' <summary>
        ''' Overload to define the text replacement strategy. 
        ''' </summary>
        ''' <param name="corpusText"></param>
        ''' <param name="documentState"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Function ContentReplacementStrategy(ByVal corpusText As String _
          , ByVal documentState As IDocState) As String
            ' Removes the matched text from the front, which assumes the text starts with
            ' MatchContent and is at least as long. An empty MatchContent removes nothing.
            Return corpusText.Substring(documentState.MatchContent.Length, corpusText.Length - documentState.MatchContent.Length)
        End Function

        ''' <summary>
        ''' Overload in order to artifically observe when states succeed.
        ''' </summary>
        ''' <param name="documentState"></param>
        ''' <remarks></remarks>
        Public Sub StateSuccessStrategy(ByVal documentState As IDocState)
        End Sub

        ''' <summary>
        ''' If the interpret function has been called.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property HasInterpreted() As Boolean Implements IInterpreter.HasInterpreted
            Get
                Return _HasInterpreted
            End Get
        End Property

        ''' <summary>
        ''' Begins the state analysis to infer structural meaning to a corpus of text.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Interpret() As Boolean Implements IInterpreter.Interpret
            Dim nextState As IDocState
            ' Empty text interprets nothing and leaves HasInterpreted False, and a Nothing corpus
            ' throws here. No return value is assigned, so callers should check HasInterpreted.
            If _Corpus.Length > 0 Then
                _HasInterpreted = True  ' Set interpreted flag.

                ' note: concrete class will need to initialize this property otherwise
                ' null refrence exception will occur.
                ValidateContent()   ' Remove extraneous markup that can cause 
                ' false matches for the general state analysis

                Dim baseState As IDocState = GetInitialState()  ' Start from inherited state
                ' The loop reads the text left by ValidateContent and only shortens this local
                ' copy, never Corpus.
                Dim content As String = Corpus
                Do While content.Length > 0
                    RaiseEvent ProgressNotification()

                    ' Use the legacy match content method as well but ensure futureproofing
                    ' with the IStateTransitionStrategy
                    If baseState.IsTransitionAvailable(content) Then
                        ' First find out what exactly the next state is
                        nextState = baseState.Transition(content)
                        ' Doing this here eats some of the content based on what was matched
                        content = ContentReplacementStrategy(content, nextState)

                        'Doing this here to ensure that the current state has access to the state once
                        ' the next has been computed AND flushes out the content transitionally
                        StateSuccessStrategy(baseState)
                        ' Only matched states are collected, in input order. Text skipped by
                        ' StateFailureStrategy adds no entry.
                        _DocStateCollection.Add(nextState)

                        ' Transition the next state into the current base state.
                        baseState = nextState
                        ' Reiterate while content still has meaning given neighboring transitions
                        ' and/or state content eitherwise will stall the interpretation.

                        ' There is no match of pattern recieved, look for remaining content
                    Else
                        content = StateFailureStrategy(content)

                    End If

                Loop    ' End loop for state matches

            End If  ' End buffer bounds contingent of content.
        End Function

    End Class

End Namespace
