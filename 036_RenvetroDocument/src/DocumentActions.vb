''' <summary>
''' An action list that runs each member in order, passing them all the same event arguments.
''' </summary>
Public Class DocumentActions
    Inherits List(Of IDocumentAction)
    Implements IDocumentAction

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        For Each action As IDocumentAction In Me
            action.Run(DocumentInfo)
        Next
    End Sub
End Class
