Namespace Renvetro.Core.Print

    ''' <summary>
    ''' Prints or previews a document. A missing outline stands for the document's current one.
    ''' </summary>
    Public Interface IPrinter
        Sub Preview(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object, Optional ByVal Outline As Renvetro.Data.IOutlineNodeCollection = Nothing)
        Sub Print(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object, Optional ByVal Outline As Renvetro.Data.IOutlineNodeCollection = Nothing, Optional ByVal AllowSelection As Boolean = True)
        Function GetPublishDocument(ByVal Document As Renvetro.Document.IDocument, Optional ByVal Outline As Renvetro.Data.IOutlineNodeCollection = Nothing) As Renvetro.Publish.PublishDocument
    End Interface

End Namespace
