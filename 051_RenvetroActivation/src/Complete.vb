' Final activation view that blocks wizard navigation: GoBack and GoNext both return False, and
' Show marks the navigator as being at its start.
Imports Renvetro.Wizard

Public Class Complete
    Implements IWizardHost

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Title = "Activation Complete"
    End Sub

    Function GoBack() As Boolean Implements IWizardHost.GoBack
        Return False
    End Function

    Function GoNext() As Boolean Implements IWizardHost.GoNext
        Return False
    End Function

    Event Navigating As Renvetro.Views.NavigateDelegate Implements IWizardHost.Navigating
    Property Navigator As IWizardNavigator Implements IWizardHost.Navigator

    Sub Predispose() Implements IWizardHost.Predispose
    End Sub

    Event RemoveView As Renvetro.Wizard.IWizardHost.RemoveViewEventHandler Implements IWizardHost.RemoveView

    Public Overrides Sub Show()
        MyBase.Show()
        ' Reads the backing field of Navigator, so Navigator must be assigned before Show is
        ' called.
        _Navigator.AtStart = True
    End Sub
End Class
