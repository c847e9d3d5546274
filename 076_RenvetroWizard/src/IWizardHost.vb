''' <summary>
''' Hosts steps: it moves back or next, holds a navigator, and reports navigation and view removal.
''' </summary>
Public Interface IWizardHost
    Sub Predispose()
    Function GoNext() As Boolean
    Function GoBack() As Boolean

    Property Navigator As IWizardNavigator
    Event Navigating As Renvetro.Views.NavigateDelegate
    Event RemoveView(sender As Object, View As Object)

End Interface
