''' <summary>
''' Marker instruction; FinishSoftOpen loads the seed workbook when one is present.
''' </summary>
Public Class ResetWorkbookInstruction
    Implements IDelayedInstruction
End Class
