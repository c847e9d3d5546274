''' <summary>
''' Steps that can also be walked in order, as the outlines and the progress counter do. Items that
''' are IStep may hold further ISteps as Children.
''' </summary>
Public Interface ISteps
    Inherits IWizardSteps
    Inherits IEnumerable(Of IWizardStep)
End Interface
