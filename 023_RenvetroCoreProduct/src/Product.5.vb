Imports Renvetro.Data

Partial Public Class Product

	''' <summary>
	''' These getters deserialize their XML on every access, so each read returns a new object.
	''' Callers that need one instance should keep the result.
	''' </summary>
	Public ReadOnly Property Upgrader() As IUpgrader
		Get
			Return GetObject(Of IUpgrader)("Upgrade.xml")
		End Get
	End Property

	Public ReadOnly Property SampleBrowser() As Renvetro.Core.SampleBrowser.ISampleBrowser
		Get
			Return GetObject(Of Renvetro.Core.SampleBrowser.ISampleBrowser)("SampleBrowser.xml")
		End Get
	End Property

	Public ReadOnly Property TemplateCreator() As Renvetro.Core.TemplateCreator.ITemplateCreator
		Get
			Return GetObject(Of Renvetro.Core.TemplateCreator.ITemplateCreator)("TemplateCreator.xml")
		End Get
	End Property

	Public ReadOnly Property SecurePlan() As Renvetro.Core.SecurePlan.ISecurePlan
		Get
			Return GetObject(Of Renvetro.Core.SecurePlan.ISecurePlan)("SecurePlan.xml")
		End Get
	End Property

End Class
