''' <summary>
''' Document action holding a Path string alongside the IDocumentAction Run entry point.
''' </summary>
Public Class SaveDocument
    Implements Renvetro.Document.IDocumentAction

    Public Path As String
    Public Sub Run(ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs) Implements Renvetro.Document.IDocumentAction.Run

    End Sub
End Class
