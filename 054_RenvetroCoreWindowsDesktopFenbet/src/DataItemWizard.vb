Imports Renvetro.Wizard
Imports Renvetro.Data

''' <summary>
''' The steps of one data item's wizard, in the order they were added. Each kind of step is also
''' kept by name; a step that was not made stays Nothing.
''' </summary>
Public Class DataItemWizard
    Inherits WizardSteps

    Public DataItem As PlanItem
    Public WizardModeSetting As Renvetro.Fact.ISimpleFact

    Public IntroStep As WizardStep
    Public SettingsStep As WizardStep
    Public WizardModeStep As WizardStep
    Public WYSIWYGStep As WizardStep
    Public ReviewStep As WizardStep
    Public PreviewStep As WizardStep

End Class
