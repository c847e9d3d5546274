' IDocumentInfo gives a document's file name, its underlying object and descriptive strings.
' IDocument adds opening from a file or stream, saving with no argument, to a file name or to a
' stream, closing, and plain and cancelable document events.
Imports System.IO

Public Interface IDocumentInfo

    Property FileName() As String

    Property Document() As Object

    Property Version() As String

    Property Product() As String

    Property Family() As String

    Property Template() As String

    Property Edition() As String

End Interface


Public Interface IDocument
    Inherits IDocumentInfo

    Sub Save()
    Sub Save(ByVal fileName As String)

    Sub Save(ByVal outStream As System.IO.Stream)
    Sub Close()
    Sub Open(ByVal fileName As String)
    Sub Open(ByVal st As Stream)

    Event DocumentCancelEvent As Renvetro.Data.DocumentCancelEventHandler
    Event DocumentEvent As Renvetro.Data.DocumentEventHandler

End Interface
