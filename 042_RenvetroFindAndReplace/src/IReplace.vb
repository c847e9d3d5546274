' Declares replacing oldValue with newValue, optionally governed by partial-match and
' case-sensitivity flags.
Option Explicit On
Option Strict On

<CLSCompliant(True)> Public Interface IReplace

    Sub Replace(ByVal oldValue As String, ByVal newValue As String)
    Sub Replace(ByVal oldValue As String, ByVal newValue As String, ByVal partialMatch As Boolean, ByVal matchCase As Boolean)

End Interface
