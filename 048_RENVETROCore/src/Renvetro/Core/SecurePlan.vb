Namespace Renvetro.Core.SecurePlan

    ''' <summary>
    ''' Sends Document, saved under Filename, to the online plan store.
    ''' </summary>
    Public Interface ISecurePlan
        Property Document() As Renvetro.Document.IDocument
        Property Filename() As String
        Sub Go(ByVal Parent As Object)
    End Interface

End Namespace
