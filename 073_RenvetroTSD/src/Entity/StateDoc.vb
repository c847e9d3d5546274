' Holds a source text and a DocStateInterpreter that the constructor creates from that text and a
' starting state, and runs the interpreter on demand. Process does nothing when the text is empty.
' Otherwise it subscribes to the interpreter's progress event and re-raises each notification as
' its own event, so callers can listen to StateDoc instead of the interpreter.
Imports Renvetro.TSD.Interpreter
Namespace Entity
Public Class StateDoc
    Private _corpus As String = ""
    Private _DocStateInterpreter As DocStateInterpreter
    Public Event ProgressNotification()
    Public Sub New(ByVal corpus As String, ByVal startState As Interfaces.IDocState)
        ' A Nothing corpus is stored as an empty string so that the Length check in Process works,
        ' but the interpreter still receives the argument exactly as it was passed.
        If corpus IsNot Nothing Then
            _corpus = corpus
        Else
            _corpus = ""
        End If
        _DocStateInterpreter = New DocStateInterpreter(corpus, startState)
    End Sub
    'Description: Transitions start state through all active states until the transition returns no state
    Public Overridable Sub Process()
        If _corpus.Length > 0 Then
            ' Removing the handler before adding it leaves exactly one subscription, so calling
            ' Process repeatedly does not raise each notification more than once.
            RemoveHandler _DocStateInterpreter.ProgressNotification, AddressOf ProgressHandler
            AddHandler _DocStateInterpreter.ProgressNotification, AddressOf ProgressHandler
            _DocStateInterpreter.Interpret()
        End If
    End Sub
    'Accessor
    Public ReadOnly Property Content() As String
        Get
            If _corpus Is Nothing Then
                Return " "
            End If
            Return _corpus
        End Get
    End Property
    'Forward the progress object from the interpret object
    Private Sub ProgressHandler()
        RaiseEvent ProgressNotification()
    End Sub
    'Property
    Public ReadOnly Property DocStateInterpreter() As DocStateInterpreter
        Get
            Return _DocStateInterpreter
        End Get
    End Property
End Class
End Namespace
