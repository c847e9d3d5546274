' Ties a document's lifetime to the product: InitDocument writes product details and resource-set
' facts into the PlanInfo settings, pushes a context naming the document and builds its bindings,
' and CloseDocument undoes that in reverse. Handlers on the watched context stamp creation and
' save times and add the open file's package to the product's own resource stores. GetDocument
' opens a file through a new context and a cloned product.
Imports Renvetro.Core.HelpSystem
Imports Renvetro.Document
Imports Renvetro.Core.AppResources
Imports Renvetro.Core.Import
Imports Renvetro.Core.Export
Imports Renvetro.Core.DocumentSetup
Imports Renvetro.Core.SampleBrowser
Imports Renvetro.Core.TemplateCreator
Imports Renvetro.Core.SecurePlan
Imports Renvetro.Data
Imports Renvetro.Core.Reports
Imports Renvetro.Core.Activation
Imports Renvetro.Core.Registration
Imports Renvetro.Core.Print
Imports Renvetro.Expert
Imports Renvetro.Factory
Imports Renvetro.Fact
Imports Renvetro.ServiceLocator
Imports Renvetro.Wizard
Imports Renvetro.Core.Review


Partial Public Class Product

#Region "Constructor"

	Public Sub InitDocument(ByVal Document As Renvetro.Document.IDocument) Implements IProduct.InitDocument
		' Any document already current in this context is closed first.
		If Not _DocumentContext.CurrentDocument Is Nothing Then
			_DocumentContext.CurrentDocument.Close()
		End If

		Dim Item As Renvetro.Fact.ISimpleFact
		With Document
			'Add all defaults
			.ContentModel.Data.SettingGroups("PlanInfo").Add("Product", Properties.Product)
			.ContentModel.Data.SettingGroups("PlanInfo").Add("Family", Properties.Family)
			.ContentModel.Data.SettingGroups("PlanInfo").Add("Version", Version)
			.ContentModel.Data.SettingGroups("PlanInfo").Add("DocumentDescription", Properties.DocumentDescription)
			.ContentModel.Data.SettingGroups("PlanInfo").Add("ProductDescription", Properties.ProductDescription)
			.ContentModel.Data.SettingGroups("PlanInfo").Add("ProductName", Properties.ProductName)
			.ContentModel.Data.SettingGroups("PlanInfo").Add("Url", Properties.Url)
			.ContentModel.Data.SettingGroups("PlanInfo").Add("LastAccessed", Date.Now)

			' Resource-set facts only fill IDs not yet present, so the values written above win; a
			' fact with ID Url, for example, is skipped.
			For Each Item In ResourceSets
				If Not .ContentModel.Data.SettingGroups("PlanInfo").Contains(Item.ID) Then
					.ContentModel.Data.SettingGroups("PlanInfo").Add(Item.ID, Item.Value)
				End If
			Next
		End With

		' The document's services go in front of the locator chain before the bindings are read,
		' so the factory building them can resolve CurrentDocument.
		AddContext(GetDocumentServices(Document))
		_DocumentBindings = DocumentBindings
	End Sub

	''' <summary>
	''' Reverses InitDocument and expects it to have run, since _DocumentBindings is Nothing before
	''' it and after this.
	''' </summary>
	Public Sub CloseDocument(ByVal Document As Renvetro.Document.IDocument) Implements IProduct.CloseDocument
		If Not Document Is Nothing Then
			RemoveHandler Document.GetSeedDocument, AddressOf GetSeedDocument
		End If

		Dim Binding As Object
		For Each Binding In _DocumentBindings
			If TypeOf Binding Is IDisposable Then
				CType(Binding, IDisposable).Dispose()
			End If
		Next
		_DocumentBindings = Nothing
		RemoveContext()
	End Sub

	''' <summary>
	''' Startup values are written once, when the document is created, while InitDocument's values
	''' are rewritten on each init.
	''' </summary>
	Private Sub _DocumentContext_AfterCreate(ByVal sender As Object, ByVal e As EventArgs) Handles _DocumentContext.AfterCreate
		With _DocumentContext.CurrentDocument
			'Add all defaults
			.ContentModel.Data.SettingGroups("PlanInfo").Add("StartupProduct", Properties.Product)
			.ContentModel.Data.SettingGroups("PlanInfo").Add("StartupFamily", Properties.Family)
			.ContentModel.Data.SettingGroups("PlanInfo").Add("StartupVersion", Version)
			.ContentModel.Data.SettingGroups("PlanInfo").Add("StartupDate", Date.Now)
		End With
	End Sub

	Private Sub _DocumentContext_BeforeSave(ByVal sender As Object, ByVal e As DocumentLoadEventArgs) Handles _DocumentContext.BeforeSave
		With e.Document
			.ContentModel.Data.SettingGroups("PlanInfo").Add("LastSave", Date.Now)
		End With

	End Sub


	Private Sub DocumentContext_FilenameChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DocumentContext.FilenameChanged
		' The first store is taken as the previous file's package and dropped.
		If MyResourceSet.Count > 0 Then
			MyResourceSet.RemoveAt(0)
		End If
		If Not String.IsNullOrEmpty(_DocumentContext.Filename) Then
			Try
				' If the file can't be opened as a package, the error is swallowed and no store is
				' added.
				Dim Store As New ResourceStore_Packaging(Renvetro.Packaging.Package.Open(_DocumentContext.Filename, IO.FileAccess.Read))
				MyResourceSet.Add(Store)
			Catch ex As Exception

			End Try
		End If
	End Sub

	Private Sub DocumentContext_OnClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DocumentContext.OnClose
		If MyResourceSet.Count > 0 Then
			MyResourceSet.RemoveAt(0)
		End If
	End Sub

	Private Sub DocumentContext_OnCreate(ByVal sender As Object, ByVal e As DocumentLoadEventArgs) Handles _DocumentContext.OnCreate
		' Unlike FilenameChanged, nothing is removed first.
		If Not String.IsNullOrEmpty(e.Filename) Then
			Try
				Dim Store As New ResourceStore_Packaging(Renvetro.Packaging.Package.Open(e.Filename, IO.FileAccess.Read))
				MyResourceSet.Add(Store)
			Catch ex As Exception

			End Try
		End If
	End Sub

	''' <summary>
	''' The new product rebuilds its resource sets with default values; each current fact is then
	''' copied by ID, so settings changed here carry over.
	''' </summary>
	Public Function Clone() As Object Implements System.ICloneable.Clone
		Dim Product As New Product(Me.ResourceGroups)

		For Each Item In ResourceSets
			Product.ProductSettings.GetFact(Item.ID).Value = Item.Value
		Next


		Return Product
	End Function

#End Region

	''' <summary>
	''' The cloned product and new context are joined by the observer, so per-document settings stay
	''' off this product.
	''' </summary>
	Public Function GetDocument(ByVal Filename As String, Optional ByVal Context As String = "Generic") As Renvetro.Document.IDocument Implements IProduct.GetDocument
		'We now create the observer , context and another product object for this document
		Dim Observer As New DocumentObserver 'Document observer is used to watch for errors such as missing resources
		Dim DocumentContext As New DocumentContext
		'We do not clone the context becuase this causes probelm with the number of open windows etc...
		Dim DocumentProduct As Product = Me.Clone()
		Observer.DocumentHelper = DocumentProduct
		Observer.DocumentContext = DocumentContext

		'Here we allow the product to override the context and create a document of the appropriate type
		DocumentContext.OpenDocumentFrom(Filename, Context)

		'The if the product contained a templkate the current document will be that template
		Return DocumentContext.CurrentDocument

	End Function


End Class
