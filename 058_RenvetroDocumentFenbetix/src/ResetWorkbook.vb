''' <summary>
''' Document action that holds no state of its own.
''' </summary>
Public Class ResetWorkbook
    Implements IDocumentAction
End Class
