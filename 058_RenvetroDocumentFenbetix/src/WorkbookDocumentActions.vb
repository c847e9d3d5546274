''' <summary>
''' Runs its actions on the current workbook of the event's document, which must be a PlanDocument
''' or the cast throws.
''' </summary>
Public Class WorkbookDocumentActions
    Inherits WorkbookActions
    Implements IDocumentAction

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        With DirectCast(DocumentInfo.Document, PlanDocument)
            Go(.SpreadsheetModel.CurrentWorkbook)
        End With
    End Sub
End Class
