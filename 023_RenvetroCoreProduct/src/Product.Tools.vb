' Exposes the upgrader, sample browser, template creator and secure plan objects, each
' deserialized afresh from its own XML resource on every read.
Imports Renvetro.Data

Partial Public Class Product

	Public ReadOnly Property Upgrader() As IUpgrader Implements IProduct.Upgrader
		Get
			' Not cached: each access deserializes Upgrade.xml again, unlike the cached
			' HelpSystem.
			Return GetObject(Of IUpgrader)("Upgrade.xml")
		End Get
	End Property

	Public ReadOnly Property SampleBrowser() As Renvetro.Core.SampleBrowser.ISampleBrowser Implements IProduct.SampleBrowser
		Get
			Return GetObject(Of Renvetro.Core.SampleBrowser.ISampleBrowser)("SampleBrowser.xml")
		End Get
	End Property

	Public ReadOnly Property TemplateCreator() As Renvetro.Core.TemplateCreator.ITemplateCreator Implements IProduct.TemplateCreator
		Get
			Return GetObject(Of Renvetro.Core.TemplateCreator.ITemplateCreator)("TemplateCreator.xml")
		End Get
	End Property

	Public ReadOnly Property SecurePlan() As Renvetro.Core.SecurePlan.ISecurePlan Implements IProduct.SecurePlan
		Get
			Return GetObject(Of Renvetro.Core.SecurePlan.ISecurePlan)("SecurePlan.xml")
		End Get
	End Property

End Class
