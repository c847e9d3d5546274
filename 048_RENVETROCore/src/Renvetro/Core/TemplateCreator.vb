Namespace Renvetro.Core.TemplateCreator

    ''' <summary>
    ''' Makes a template of a document; False when the user cancels.
    ''' </summary>
    Public Interface ITemplateCreator
        Function Go(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object) As Boolean
    End Interface

End Namespace
