Imports Renvetro.Document
Imports Renvetro.Data
Imports Renvetro.Expert
Imports Renvetro.Factory

Partial Public Class Product

	''' <summary>
	''' Types of documents that may be created by this product and known to this product. There are
	''' ofter attempts to create documents not understood by this product. A relevant exception can 
	''' then be thrown if such an attempt is made
	''' </summary>
	''' <remarks></remarks>
	Private ReadOnly Property DocumentTypes() As DocumentTypes
		Get
			' This is read fresh on every access. GetDocumentServices reads it once per
			' document.
			Return GetObject(Of DocumentTypes)("DocumentTypes.xml")
		End Get
	End Property

	Public ReadOnly Property Templates() As Templates Implements IProduct.Templates
		Get
			Return GetObject(Of Templates)("Templates.xml")
		End Get
	End Property

	Public ReadOnly Property Cultures() As Cultures Implements IProduct.Cultures
		Get
			Return GetObject(Of Cultures)("Cultures.xml")
		End Get
	End Property

	Public ReadOnly Property ToolbarList() As ToolbarList Implements IProduct.ToolbarList
		Get
			Return GetObject(Of ToolbarList)("Toolbar.xml")
		End Get
	End Property

	''' <summary>
	''' This function will also read in a generic form of the same rule files
	''' which are not specific to the product. As the assemblies are only available to
	''' generic rules the totality of all avaiable rules will be a concatenation of product 
	''' spcific rules + generic rules which dont link to undefined system assemblies.
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property DefaultRules() As System.Collections.Generic.Dictionary(Of String, IRuleCollection) Implements IProduct.DefaultRules
		Get

			Dim Document As New System.Xml.XmlDocument
			' Only a missing Rules.xml returns Nothing. Callers must treat Nothing as meaning
			' there are no default rules. Other errors propagate.
			Try
				Document.Load(Resources.GetResourceXml("Rules.xml", Nothing))

				' Only the direct Rules children of the root element are taken. Each one is
				' keyed by its ID, and a duplicate ID makes Dictionary.Add throw.
				Dim RulesetCollections As System.Xml.XmlNodeList = Document.DocumentElement.SelectNodes("Rules")

				Dim RuleCollection As System.Xml.XmlElement
				Dim Rulesets As New System.Collections.Generic.Dictionary(Of String, IRuleCollection)
				For Each RuleCollection In RulesetCollections
					Rulesets.Add(RuleCollection.GetAttribute("ID"), New RuleItemCollectionXML(RuleCollection.GetAttribute("ID"), "Rule", RuleCollection))
				Next
				Return Rulesets
			Catch ex As Renvetro.Resources.ResourceNotFoundException
				'Fail gracefully
				Return Nothing
			End Try


		End Get
	End Property

	Public ReadOnly Property NewDocumentAction() As IDocumentAction Implements IProduct.NewDocumentAction
		Get
			Dim DocumentActions As New DocumentActions
			Dim DocAct As Renvetro.Document.IDocumentAction

			' This code iterates through all the DocAct objects in the resource newdocument.xml
			' to get the actions associated with the new document
			Try
				' A missing NewDocument.xml gives an empty DocumentActions and not Nothing, so
				' callers can run the result without a null check.
				Dim Actions() As Renvetro.Document.IDocumentAction = GetObjects(Of Renvetro.Document.IDocumentAction)("NewDocument.xml")
				For Each DocAct In Actions
					DocumentActions.Add(DocAct)
				Next
			Catch ex As Renvetro.Resources.ResourceNotFoundException
				'do nothing
			End Try

			Return DocumentActions
		End Get
	End Property

	Public ReadOnly Property DocumentInitAction() As Renvetro.Document.IDocumentAction Implements IProduct.DocumentInitAction
		Get
			Dim DocumentActions As New DocumentActions
			Dim DocAct As Renvetro.Document.IDocumentAction

			' This code iterates through all the DocAct objects in the resource documentinit.xml
			' to get the actions associated with the init document
			Try
				' A missing DocumentInit.xml gives an empty DocumentActions, just as
				' NewDocumentAction does.
				Dim Actions() As Renvetro.Document.IDocumentAction = GetObjects(Of Renvetro.Document.IDocumentAction)("DocumentInit.xml")
				For Each DocAct In Actions
					DocumentActions.Add(DocAct)
				Next
			Catch ex As Renvetro.Resources.ResourceNotFoundException
				'this product just does not implement this feature
			End Try

			Return DocumentActions
		End Get
	End Property

	Public ReadOnly Property DefaultTriggers() As Dictionary(Of String, ITriggerCollection) Implements IProduct.DefaultTriggers
		Get

			Dim Document As New System.Xml.XmlDocument
			Try
				Document.Load(Resources.GetResourceXml("Triggers.xml", Nothing))

				Dim TriggerGroups As System.Xml.XmlNodeList = Document.DocumentElement.SelectNodes("Triggers")

				Dim Node As System.Xml.XmlElement
				Dim Triggers As New Dictionary(Of String, ITriggerCollection)
				For Each Node In TriggerGroups
					' Trigger groups are keyed by their ID attribute. A duplicate ID throws
					' ArgumentException.
					Triggers.Add(Node.GetAttribute("ID"), New Data.TriggerItemCollectionXML(Node.GetAttribute("ID"), "Trigger", Node))
				Next
				Return Triggers
			Catch ex As Renvetro.Resources.ResourceNotFoundException
				'Fail gracefully
				Return Nothing
			End Try
		End Get
	End Property

	Private _DataItemInfo As Renvetro.Document.DataItemInfo
	Public ReadOnly Property DataItemInfo() As DataItemInfo Implements IProduct.DataItemInfo
		Get
			' The value is cached after the first load. A Nothing result is loaded again on
			' the next read.
			If (_DataItemInfo Is Nothing) Then
				_DataItemInfo = GetObject(Of DataItemInfo)("DataItemInfo.xml")
			End If
			Return _DataItemInfo
		End Get
	End Property

	Public ReadOnly Property Conversion() As Renvetro.Document.IDocumentAction Implements IProduct.Conversion
		Get
			Return GetObject(Of Renvetro.Document.IDocumentAction)("Conversion.xml")
		End Get
	End Property

	Private Function GetDocumentServices(ByVal Document As Renvetro.Document.IDocument) As Renvetro.ServiceLocator.IServiceLocator
		' These services are scoped to the document. AddContext puts them in front of the base
		' locators.
		Dim DocumentServices As New Renvetro.ServiceLocator.ServiceLocator
		DocumentServices.Add("CurrentDocumentTypes", DocumentTypes)
		DocumentServices.Add("CurrentDocument", Document)
		Return DocumentServices
	End Function


	Public Function GetDocumentObject(ByVal Extension As String) As Renvetro.Document.IDocument Implements IProduct.GetDocumentObject


		Dim Path As String

		If String.IsNullOrEmpty(Extension) Then
			Path = "/Documents/Document/*"
		Else
			' The extension is lower-cased before matching, so Ext values in
			' DocumentObject.xml must be lower case. An empty extension matches any Document
			' entry.
			Path = "/Documents/Document[@Ext='" & Extension.ToLower & "']/*"
		End If

		Dim Reader As System.Xml.XmlReader
		Try
			Reader = Resources.GetResourceXml("DocumentObject.xml", Path)
		Catch ex As Renvetro.Resources.ResourcePathNotFoundException
			Return Nothing
		End Try
		'With the ResourceSet selected create a factory
		Dim Factory As IFactory = Me.GetFactory
		Dim Document As Renvetro.Document.IDocument = Factory.GetObject(Reader)
		' CloseDocument removes this handler. Until then the document holds a reference to
		' this product.
		AddHandler Document.GetSeedDocument, AddressOf GetSeedDocument
		Return Document

	End Function

	''' <summary>
	''' Read the given seed document from the packaging
	''' we will need to restore the stream in th cases of initiating the doument
	''' from a template. I think this use case could actually be used with packages
	'''  where a number of files where added with the appropriate resource id
	''' </summary>
	Private Sub GetSeedDocument(ByVal Sender As Object, ByVal Seed As Renvetro.Document.SeedDocumentEventArgs)

		' The seed Id is used directly as a resource path in the product resources.
		Seed.Stream = Resources.GetStream(Seed.Id)
	End Sub


	Public ReadOnly Property MainMenu() As MenubarList Implements IProduct.MainMenu
		Get
			Return GetObject(Of MenubarList)("MainMenu.xml")
		End Get
	End Property


	''' <summary>
	''' This value returns the license agreement to be displayed when the app is oppened
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property LicenseAgreement() As String Implements IProduct.LicenseAgreement
		Get
			Dim Stream As IO.Stream = Resources.GetStream("LicenseAgreement.rtf")
			Dim Reader As New IO.StreamReader(Stream)
			' The agreement is returned as raw RTF text.
			Return Reader.ReadToEnd

		End Get
	End Property

	''' <summary>
	''' Get the most recent version of the current productfor the user
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property Version() As String Implements IProduct.Version
		Get
			' The native software key is tried first, and then the Wow6432Node path that
			' 32-bit installs use on 64-bit Windows. The registry is read on every access.
			Dim SoftwareKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\Contoso Labs\CoreX\" & Properties.Product)
			If SoftwareKey Is Nothing Then
				Return CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Wow6432Node\Contoso Labs\CoreX\" & Properties.Product, "Version", String.Empty))
			Else
				Return CStr(SoftwareKey.GetValue("Version"))
			End If

		End Get
	End Property

	Public Property SerialNumber() As ISerialNumber Implements IProduct.SerialNumber

	Public ReadOnly Property DocumentRules() As Renvetro.Document.DocumentRules Implements IProduct.DocumentRules
		Get
			Return GetObject(Of Renvetro.Document.DocumentRules)("DocumentRules.xml")
		End Get
	End Property

	Public ReadOnly Property AppResources() As Renvetro.Core.AppResources.IAppResources Implements IProduct.AppResources
		Get
			Return GetObject(Of Renvetro.Core.AppResources.IAppResources)("AppResources.xml")
		End Get
	End Property

End Class
