Namespace Chooser

    ''' <summary>
    ''' Steps that branch: the ChooserStep first, then the steps of the choice made on it. Going
    ''' back to the ChooserStep and choosing again switches to the other choice's steps. Lookups
    ''' follow IWizardSteps: StepNotFoundException for a step not in the chooser step or the chosen
    ''' steps, Nothing when there is no step beyond.
    ''' </summary>
    Public Class WizardChooser
        Implements IWizardSteps

        Public Property ChooserStep() As ChooserStep

        Public Sub New()
        End Sub

        Public Sub New(ByVal ChooserStep As ChooserStep)
            Me.ChooserStep = ChooserStep
        End Sub

        ''' <summary>
        ''' The steps of the current choice; Nothing while the choice has none.
        ''' </summary>
        Private ReadOnly Property ChosenSteps() As IWizardSteps
            Get
                Dim Choice As IWizardChoice = TryCast(ChooserStep.Choice, IWizardChoice)
                If Choice Is Nothing Then Return Nothing
                Return Choice.WizardSteps
            End Get
        End Property

        Public Function GetNextStep(ByVal CurrentStep As IWizardStep, Optional ByVal NavigatableOnly As Boolean = False) As IWizardStep Implements IWizardSteps.GetNextStep
            If CurrentStep Is Nothing Then Return ChooserStep
            Dim Steps As IWizardSteps = ChosenSteps
            If CurrentStep Is ChooserStep Then
                If Steps Is Nothing Then Return Nothing
                Return Steps.GetNextStep(Nothing, NavigatableOnly)
            End If
            If Steps Is Nothing Then Throw New StepNotFoundException
            Return Steps.GetNextStep(CurrentStep, NavigatableOnly)
        End Function

        Public Function NextStepExists(ByVal CurrentStep As IWizardStep, Optional ByVal NavigatableOnly As Boolean = False) As Boolean Implements IWizardSteps.NextStepExists
            If CurrentStep Is Nothing Then Return True
            Dim Steps As IWizardSteps = ChosenSteps
            If CurrentStep Is ChooserStep Then
                Return Steps IsNot Nothing AndAlso Steps.NextStepExists(Nothing, NavigatableOnly)
            End If
            If Steps Is Nothing Then Throw New StepNotFoundException
            Return Steps.NextStepExists(CurrentStep, NavigatableOnly)
        End Function

        Public Function GetPreviousStep(ByVal CurrentStep As IWizardStep, Optional ByVal NavigatableOnly As Boolean = False) As IWizardStep Implements IWizardSteps.GetPreviousStep
            If CurrentStep Is ChooserStep Then Return Nothing
            Dim Steps As IWizardSteps = ChosenSteps
            If Steps Is Nothing Then
                If CurrentStep Is Nothing Then Return ChooserStep
                Throw New StepNotFoundException
            End If
            ' Before the first chosen step comes the ChooserStep.
            Dim PreviousStep As IWizardStep = Steps.GetPreviousStep(CurrentStep, NavigatableOnly)
            If PreviousStep Is Nothing Then Return ChooserStep
            Return PreviousStep
        End Function

        Public Function PreviousStepExists(ByVal CurrentStep As IWizardStep, Optional ByVal NavigatableOnly As Boolean = False) As Boolean Implements IWizardSteps.PreviousStepExists
            If CurrentStep Is ChooserStep Then Return False
            If CurrentStep Is Nothing Then Return True
            Dim Steps As IWizardSteps = ChosenSteps
            If Steps Is Nothing Then Throw New StepNotFoundException
            ' Throws when the step is not among the chosen ones; otherwise the ChooserStep is before it.
            Steps.PreviousStepExists(CurrentStep, NavigatableOnly)
            Return True
        End Function

        Public Function GetStep(ByVal Key As String) As IWizardStep Implements IWizardSteps.GetStep
            If ChooserStep.Key = Key Then Return ChooserStep
            Dim Steps As IWizardSteps = ChosenSteps
            If Steps Is Nothing Then Return Nothing
            Return Steps.GetStep(Key)
        End Function

    End Class

End Namespace
