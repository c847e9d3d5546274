' Builds the importer and exporter from Import.xml and Export.xml through the product's object
' factory, anew on each read.
Imports Renvetro.Core.Import
Imports Renvetro.Core.Export

Partial Public Class Product

#Region "Importer"

	Public ReadOnly Property Importer() As IImporter Implements IProduct.Importer
		Get
			Return GetObject(Of IImporter)("Import.xml")
		End Get
	End Property

	Public ReadOnly Property Exporter() As IExporter Implements IProduct.Exporter
		Get
			Return GetObject(Of IExporter)("Export.xml")
		End Get
	End Property

#End Region

End Class
