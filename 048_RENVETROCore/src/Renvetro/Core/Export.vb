Namespace Renvetro.Core.Export

    ''' <summary>
    ''' Exports a document. A missing outline stands for the document's current one.
    ''' </summary>
    Public Interface IExporter
        Sub Export(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object, Optional ByVal Outline As Renvetro.Data.IOutlineNodeCollection = Nothing)
    End Interface

End Namespace
