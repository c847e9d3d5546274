Imports Renvetro.Collections
Imports Renvetro.Core.HelpSystem
Imports Renvetro.Document
Imports Renvetro.Core.Reports
Imports Renvetro.Core.Activation
Imports Renvetro.Core.Registration
Imports Renvetro.Core.Print
Imports Renvetro.Core.Review
Imports Renvetro.Core.AppResources
Imports Renvetro.Core.Import
Imports Renvetro.Core.Export
Imports Renvetro.Core.DocumentSetup
Imports Renvetro.Core.SampleBrowser
Imports Renvetro.Core.TemplateCreator
Imports Renvetro.Core.SecurePlan
Imports Renvetro.Data
Imports Renvetro.Expert
Imports Renvetro.Factory
Imports Renvetro.Resources

'''<summary>
''' The Prodcut Object performs File, Property, Setting Object Activity,
''' Loading(States) and Saving(Actions) This also ecompases the logic of a 
''' Procts external face; File Related, Object Related, Visual Related, 
''' Bussiness Related, Special Object Activity (Graphs etc...)
'''</summary>

Partial Public Class Product

#Region "IProduct"

	''' <summary>
	''' In short this is a way to access resourcesr
	''' </summary>
	''' <remarks></remarks>
	Function GetResourceURL(ByVal RelativeUrl As String) As String Implements IProduct.GetResourceURL
		Return Resources.GetUrl(RelativeUrl)
	End Function

	''' <summary>
	''' Property Groups holds a list of document scoped facts
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property VirtualFacts() As Renvetro.Fact.IGetFact Implements IProduct.VirtualFacts
		Get
			Return GetObject(Of Fact.IGetFact)("VirtualFacts.xml")
		End Get
	End Property

	Public ReadOnly Property Properties() As Properties Implements IProduct.Properties
		Get
			Return GetObject(Of Properties)("Properties.xml")
		End Get
	End Property

	''' <summary>
	''' Returns a value indicating if a resource exissts at this path
	''' </summary>
	''' <param name="RelativeUrl"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Function ResourceExists(ByVal RelativeUrl As String) As Boolean Implements IProduct.ResourceExists
		Return Resources.UrlExists(RelativeUrl)
	End Function

	Public ReadOnly Property Icon() As System.Drawing.Icon Implements IProduct.Icon
		Get
			' Each read builds a new Icon from icon.ico. The caller owns it.
			Using IconStream As System.IO.Stream = Resources.GetStream("icon.ico")
				Return New System.Drawing.Icon(IconStream)
			End Using
		End Get
	End Property

	Public ReadOnly Property HelpSystem() As Renvetro.Core.HelpSystem.IHelpSystem Implements IProduct.HelpSystem
		Get
			' The help system is loaded once and cached. Most other resources here are
			' reloaded on every access.
			If Not (_HelpSystem Is Nothing) Then Return _HelpSystem
			_HelpSystem = GetObject(Of Renvetro.Core.HelpSystem.IHelpSystem)("HelpSystem.xml")
			Return _HelpSystem

		End Get
	End Property

	Private _HelpSystem As Renvetro.Core.HelpSystem.IHelpSystem

	Public Function GetView(ByVal Key As String) As Object Implements IProduct.GetView

		'This is teh file and the path part
		':x
		'x:y

		Dim Resource As String
		Dim Path As String

		Dim Lengths() As String = Split(Key, ":", 2)
		If Lengths.Length = 1 Then
			'Default value
			Resource = "Views.xml"
			Path = "/Views/View[@Key='" & Lengths(0) & "']/*" 'The root element object element is used
		Else
			Resource = Lengths(0)
			If Not Resource.EndsWith(".xml", StringComparison.CurrentCultureIgnoreCase) Then
				Resource = Resource & ".xml"
			End If

			If String.IsNullOrEmpty(Lengths(1)) Then
				Path = Nothing
			Else
				Path = "/Views/View[@Key='" & Lengths(1) & "']/*" 'The root element object element is used
			End If
		End If

		Try
			Return GetObject(Of Object)(Resource, Path)
		Catch ex As Renvetro.Resources.ResourceNotFoundException
			' An item the user added (its ID a new GUID) has no view of its own: it gets the view of
			' its data group, e.g. "Topics" for "Topics/3F25...", where <ItemKey /> stands for its key.
			If Lengths.Length = 1 AndAlso Key.Contains("/") Then
				Try
					Return GetObject(Of Object)(Resource, "/Views/View[@Key='" & Split(Key, "/")(0) & "']/*", New Hashtable From {{"ItemKey", Key}})
				Catch ex2 As Renvetro.Resources.ResourceNotFoundException
				End Try
			End If
			' A missing resource becomes a ViewNotFoundException that carries the whole key.
			' Deserialization errors pass through as ApplicationException.
			Throw New ViewNotFoundException(Key, ex)
		End Try
	End Function

#End Region

	''' <summary>
	''' This skips ahead to the first element. It returns False at an end tag, or when the input
	''' runs out, because a Boolean function with no explicit return gives False.
	''' </summary>
	Private Function MoveToElement(ByVal reader As System.Xml.XmlReader) As Boolean

		Do
			Select Case reader.NodeType
				Case Xml.XmlNodeType.Element
					Return True
				Case Xml.XmlNodeType.EndElement
					Return False
			End Select
		Loop While reader.Read()

	End Function

End Class
