' Holds the watched document context whose events drive the document handlers, and builds the task
' wizard steps from TaskWizard.xml.
Partial Public Class Product

#Region "Constructor"

	Private WithEvents _DocumentContext As Renvetro.Document.DocumentContext

#End Region

	Public Function GetTaskWizardItems() As Renvetro.Wizard.IWizardSteps Implements IProduct.GetTaskWizardItems
		Return Me.GetObject(Of Renvetro.Wizard.IWizardSteps)("TaskWizard.xml")
	End Function

End Class
