' The basic step contract: a key, a title, a view and its lifecycle calls.
Imports System.Windows.Forms

Public Interface IWizardStep

    Property Key() As String
    Property Title() As String
    Sub Validate()
    Sub Hide()
    Sub Init()
    Sub Show()
    Sub Destroy()
    Property View As Object

End Interface
