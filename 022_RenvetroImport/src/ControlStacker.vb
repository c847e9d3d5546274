''' <summary>
''' Wizard step whose page is a stack of controls, laid out in the order they are added.
''' </summary>
Public Class ControlStacker
    Inherits Renvetro.Wizard.WizardStepView

    Public Sub AddToStack(ByVal Control As Control, ByVal Dock As DockStyle)
        Control.Dock = Dock
        Controls.Add(Control)
        ' Docking starts from the back, so the newest control goes to the front to sit after the others.
        Control.BringToFront()
    End Sub
End Class
