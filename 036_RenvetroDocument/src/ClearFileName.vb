''' <summary>
''' Requires DocumentLoadEventArgs and sets that argument's Filename to an empty string.
''' </summary>
Public Class ClearFileName
    Implements IDocumentAction

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        CType(DocumentInfo, DocumentLoadEventArgs).Filename = ""
    End Sub
End Class
