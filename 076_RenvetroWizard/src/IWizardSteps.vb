''' <summary>
''' A step collection looked up by key and walked from a current step; each Exists check pairs with
''' a Get call, and NavigatableOnly narrows the walk.
''' </summary>
Public Interface IWizardSteps
    Function NextStepExists(CurrentStep As IWizardStep, Optional NavigatableOnly As Boolean = False) As Boolean
    Function GetNextStep(CurrentStep As IWizardStep, Optional NavigatableOnly As Boolean = False) As IWizardStep
    Function PreviousStepExists(CurrentStep As IWizardStep, Optional NavigatableOnly As Boolean = False) As Boolean
    Function GetPreviousStep(CurrentStep As IWizardStep, Optional NavigatableOnly As Boolean = False) As IWizardStep
    Function GetStep(Key As String) As IWizardStep
End Interface
