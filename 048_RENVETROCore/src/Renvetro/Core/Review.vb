Namespace Renvetro.Core.Review

    ''' <summary>
    ''' Reviews a document.
    ''' </summary>
    Public Interface IReviewer
        Sub Go(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object)
    End Interface

End Namespace
