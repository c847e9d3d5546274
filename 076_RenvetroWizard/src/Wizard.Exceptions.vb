' Application exception types for wizard failures; only StepNotFoundException supplies its own
' message.
Imports System

Public Class ValidateException
    Inherits ApplicationException
End Class
Public Class HideException
    Inherits ApplicationException
End Class
Public Class StepNotFoundException
    Inherits ApplicationException
    Public Sub New()
        MyBase.New("Step not found")
    End Sub
End Class
