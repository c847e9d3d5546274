''' <summary>
''' The wizard window the Activator shows.
''' </summary>
Public Class ActivationWindow
    Inherits Renvetro.Wizard.WizardForm

End Class
