Imports System.ComponentModel

''' <summary>
''' Raised by an outline when the user picks WizardStep. The host sets Cancel when it cannot show
''' the step, and the outline then keeps its previous selection.
''' </summary>
Public Class WizardOutlineShowItemEventArgs
    Inherits CancelEventArgs

    Public ReadOnly WizardStep As IWizardStep

    Public Sub New(ByVal WizardStep As IWizardStep)
        Me.WizardStep = WizardStep
    End Sub
End Class
