Namespace Renvetro.Core.DocumentSetup

    ''' <summary>
    ''' Sets up Document, as after it is created.
    ''' </summary>
    Public Interface IDocumentSetup
        Property Document() As Renvetro.Document.IDocument
        Sub Go(ByVal Parent As Object)
    End Interface

End Namespace
