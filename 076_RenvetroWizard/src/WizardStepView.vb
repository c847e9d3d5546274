' Provides a base user control that acts as a wizard step. Validate raises Advancing so handlers
' can cancel the move, and a cancel becomes a ValidateException. The lifecycle members are empty
' hooks for subclasses, and View returns the control itself.
Imports System.ComponentModel

Public Class WizardStepView
	Inherits UserControl
	Implements IWizardStep

	Public Event Advancing(ByVal sender As Object, ByVal CancelEventArgs As CancelEventArgs)

	Public Overridable Shadows Sub Validate() Implements IWizardStep.Validate
		Dim Args As New CancelEventArgs()
		RaiseEvent Advancing(Me, Args)
		If Args.Cancel Then
			Throw New ValidateException
		End If
	End Sub

	Public Overridable Property Key() As String Implements IWizardStep.Key
	Public Overridable Property Title() As String Implements IWizardStep.Title
	Public Overridable Shadows Sub Hide() Implements IWizardStep.Hide
	End Sub
	Public Overridable Sub Destroy() Implements IWizardStep.Destroy
	End Sub
	Public Overridable Sub Init() Implements IWizardStep.Init
	End Sub
	Public Overridable Shadows Sub Show() Implements IWizardStep.Show
	End Sub

	Public Overridable Property View() As Object Implements IWizardStep.View
		Get
			Return Me
		End Get
		Set(ByVal value As Object)
			' View always refers to this control, so any assignment throws.
			Throw New System.ApplicationException
		End Set
	End Property
End Class
