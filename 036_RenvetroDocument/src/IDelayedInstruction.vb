''' <summary>
''' Marker for an instruction gathered while a document loads and handed to FinishSoftOpen.
''' </summary>
Public Interface IDelayedInstruction
End Interface
