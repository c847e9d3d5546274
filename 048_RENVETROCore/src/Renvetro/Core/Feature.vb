Namespace Renvetro.Core.Feature

    ''' <summary>
    ''' A tool started from a menu or toolbar entry. Shutdown is raised when the tool is done.
    ''' </summary>
    Public Interface IFeature
        Event Shutdown(ByVal sender As Object, ByVal e As EventArgs)
        Sub Go(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object)
    End Interface

End Namespace
