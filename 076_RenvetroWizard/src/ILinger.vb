''' <summary>
''' Marks a step view that outlives the wizard panel showing it: the panel removes it but does not
''' dispose it.
''' </summary>
Public Interface ILinger
End Interface
