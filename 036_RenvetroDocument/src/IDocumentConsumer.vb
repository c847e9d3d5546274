''' <summary>
''' Contract for any object that holds a reference to an IDocument.
''' </summary>
Public Interface IDocumentConsumer
	Property Document As IDocument
End Interface

Public Interface IDocumentAction
	Sub Run(DocumentInfo As Document.DocumentEventArgs)
End Interface
