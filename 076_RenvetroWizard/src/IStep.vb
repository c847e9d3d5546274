' A wizard step placed in a tree, with parent, children, depth, visibility flags and change
' notification.
Imports System.ComponentModel

Public Interface IStep
    Inherits IWizardStep
    Inherits INotifyPropertyChanged

    Property Children As IWizardSteps
    Property Parent As IStep
    Property Navigatable As Boolean
    Property Enabled As Boolean
    ReadOnly Property Level As Integer
    Property [Virtual] As Boolean
End Interface
