' Turns XML resources into objects: a resource is located by ID and optional XPath, then
' deserialized by a factory that resolves services through the product's locator chain plus any
' extras passed per call. Document contexts are pushed onto the front of that chain and popped in
' reverse order.
Imports Renvetro.Document
Imports Renvetro.Factory
Imports Renvetro.Data

Partial Public Class Product

#Region "Resource Groups"

	Public ReadOnly Property DocumentSetup() As Renvetro.Core.DocumentSetup.IDocumentSetup Implements IProduct.DocumentSetup
		Get
			Return GetObject(Of Renvetro.Core.DocumentSetup.IDocumentSetup)("DocumentSetup.xml")
		End Get
	End Property

#End Region
#Region "Documents"
	''' <summary>
	''' The resource lookup runs outside the wrapping Try below, so a ResourceNotFoundException
	''' reaches callers unwrapped and they can catch it.
	''' </summary>
	Public Function GetObject(Of T)(ByVal ResourceId As String, Optional ByVal XPath As String = Nothing, Optional ByVal Services As System.Collections.IDictionary = Nothing) As T Implements IResourceFactory.GetObject
		Return GetObject(Of T)(Resources.GetResourceXml(ResourceId, XPath), Services)
	End Function

	Private Function GetFactory(Optional ByVal Services As System.Collections.IDictionary = Nothing) As IFactory
		' A new decorator per call keeps extra services, such as GetView's ItemKey, from leaking
		' into later calls.
		Dim ContextFactory As ContextFactoryDecorator = New ContextFactoryDecorator(BaseServiceLocator)
		Dim Item As DictionaryEntry
		If Not Services Is Nothing Then
			For Each Item In Services
				ContextFactory.Add(Item.Key, Item.Value)
			Next
		End If
		Return ContextFactory

	End Function

	Public Function GetObject(Of T)(ByVal Reader As System.Xml.XmlReader, Optional ByVal Services As System.Collections.IDictionary = Nothing) As T Implements IResourceFactory.GetObject
		Dim ContextFactory As IFactory = GetFactory(Services)
		Try
			Return ContextFactory.GetObject(Reader)
		Catch ex As Exception
			Throw New ApplicationException("Error deserializing object", ex)
		End Try
	End Function


	Public Function GetObjects(Of T)(ByVal ResourceId As String, Optional ByVal XPath As String = Nothing, Optional ByVal Services As System.Collections.IDictionary = Nothing) As T()
		Dim Readers() As System.Xml.XmlReader = Resources.GetResourceXmls(ResourceId, XPath)
		' One slot per matching reader; with none, an empty array is returned.
		Dim Objects(Readers.Length - 1) As T
		Dim i As Integer = 0
		Dim ContextFactory As IFactory = GetFactory(Services)
		For Each Reader In Readers
			Try
				Objects(i) = ContextFactory.GetObject(Reader)
			Catch ex As Exception
				Throw New ApplicationException("Error deserializing resource: '" & ResourceId & "'", ex)
			End Try

			i += 1
		Next
		Return Objects
	End Function

#End Region

#Region "Context management"

	Private Contexts As Stack(Of Renvetro.ServiceLocator.IServiceLocator)

	''' <summary>
	''' Inserting at index 0 puts the newest context ahead of the product's own services; the stack
	''' lets RemoveContext take back exactly that locator, last in first out.
	''' </summary>
	Private Sub AddContext(ByVal Context As Renvetro.ServiceLocator.IServiceLocator)
		Contexts.Push(Context)
		BaseServiceLocator.Insert(0, Context)
	End Sub

	Private Sub RemoveContext()
		' Does nothing when no context is pushed.
		If Contexts.Count > 0 Then
			Dim Context As Renvetro.ServiceLocator.IServiceLocator = Contexts.Pop()
			BaseServiceLocator.Remove(Context)
		End If
	End Sub

#End Region

#Region "Services"

	Public ReadOnly Property ProductSettings() As Renvetro.Fact.IGetFact Implements IProduct.ProductSettings
		Get
			Return ResourceSets
		End Get
	End Property

#End Region

End Class
