Imports Renvetro.Wizard
Imports Renvetro.Wizard.Chooser

''' <summary>
''' A chooser step with no view: its one choice carries the registration steps it is given, so they
''' follow activation.
''' </summary>
Public Class RegistrationStep
    Inherits ChooserStep

    Public Sub New(ByVal RegistrationSteps As IWizardSteps)
        Dim Registration As New WizardChoice
        Registration.Key = "Registration"
        Registration.Name = "Register"
        Registration.WizardSteps = RegistrationSteps
        Choice = Registration
    End Sub

End Class
