''' <summary>
''' A host that shows a step from navigation arguments or removes one.
''' </summary>
Public Interface IWizardView
    Inherits IWizardHost

    Sub RemoveStep(Optional Key As String = "")
    Sub ShowStep(NavigationInfo As Renvetro.Views.NavigationEventArgs)
End Interface
