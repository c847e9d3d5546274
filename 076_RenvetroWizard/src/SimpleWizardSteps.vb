''' <summary>
''' A flat list of steps shown one after another in the order they are added. Steps may leave Key
''' empty.
''' </summary>
Public Class SimpleWizardSteps
    Inherits WizardSteps
End Class
