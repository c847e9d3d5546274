' Declares string lookup, optionally with partial-match and case flags, returning an untyped
' Object.
Option Explicit On
Option Strict On

<CLSCompliant(True)> Public Interface IFind

    Function Find(ByVal value As String) As Object
    Function Find(ByVal value As String, ByVal partialMatch As Boolean, ByVal matchCase As Boolean) As Object

End Interface
