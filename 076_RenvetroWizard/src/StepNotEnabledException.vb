''' <summary>
''' Exception thrown when navigation targets a step that is disabled.
''' </summary>
Public Class StepNotEnabledException : Inherits ApplicationException

    Public Sub New()
        MyBase.New("Step not enabled")
    End Sub
End Class
