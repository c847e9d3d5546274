''' <summary>
''' A delayed instruction that can also be carried out directly through Go.
''' </summary>
Public Interface IDelayedInstructionAction
	Inherits IDelayedInstruction
	Sub Go()
End Interface
