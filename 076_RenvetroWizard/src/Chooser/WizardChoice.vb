Namespace Chooser

    ''' <summary>
    ''' One choice offered by a ChooserStep: the steps that follow when it is chosen.
    ''' </summary>
    Public Interface IWizardChoice
        Inherits Collections.IDescriptiveItem

        Property WizardSteps() As IWizardSteps
    End Interface

    Public Class WizardChoice
        Implements IWizardChoice

        Public Property Key() As String Implements Collections.ISimpleItem.Key
        Public Property Name() As String Implements Collections.ISimpleItem.Name
        Public Property Description() As String Implements Collections.IDescriptiveItem.Description
        Public Property WizardSteps() As IWizardSteps Implements IWizardChoice.WizardSteps

        ''' <summary>
        ''' Lists show a choice by its Name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

End Namespace
