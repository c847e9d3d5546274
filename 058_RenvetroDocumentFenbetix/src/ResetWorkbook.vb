''' <summary>
''' Document action that holds no state of its own.
''' </summary>
Public Class ResetWorkbook
    Implements IDocumentAction

    ''' <summary>
    ''' Asks FinishSoftOpen, through the load's delayed instructions, for the seed workbook.
    ''' </summary>
    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        DocumentInfo.DelayedInstructions.Add(New ResetWorkbookInstruction)
    End Sub
End Class
