' Runs an interpretation on request and reports whether one has happened.
Namespace Interfaces
Public Interface IInterpreter
    ReadOnly Property HasInterpreted() As Boolean

    Function Interpret() As Boolean
End Interface
End Namespace
