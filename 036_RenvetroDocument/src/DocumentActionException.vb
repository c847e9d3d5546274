''' <summary>
''' An exception that is also a document action: running it throws itself, carrying any message
''' given to its constructor.
''' </summary>
Public Class DocumentActionException
    Inherits ApplicationException
    Implements IDocumentAction
    Public Sub Run(ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs) Implements Renvetro.Document.IDocumentAction.Run
        Throw Me
    End Sub
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
