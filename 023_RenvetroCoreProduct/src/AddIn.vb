Imports System.ComponentModel
Imports Renvetro.Fact
Imports Renvetro.Events
Imports Renvetro.Collections
Imports Renvetro.Document
Imports Renvetro.Factory

''' <summary>Provides a simple method of specifying the circumstances when a particular addin is supported.  Test for both a family Id and its versioning
''' </summary>
<DefaultProperty("Xml")> Public Class AddIn
	Implements IDocumentAction
	Public FamilyId As String
	Public FamilyIdList As List(Of String)
	Public Version As String
	Public SupportedFamilyIds As List(Of String)
	Public SupportedVersions As List(Of String)
	Public ResourceFactory As IResourceFactory
	Public Xml As Xml.XmlElement

	Public Overridable Sub Run(ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs) Implements Renvetro.Document.IDocumentAction.Run
		' Binds as (list test OrElse FamilyId test) AndAlso version test, so a Nothing
		' FamilyIdList falls back to FamilyId. SupportedFamilyIds and SupportedVersions must
		' not be Nothing.
		If (Not FamilyIdList Is Nothing AndAlso ListContains(SupportedFamilyIds, FamilyIdList) _
			OrElse SupportedFamilyIds.Contains(FamilyId)) AndAlso SupportedVersions.Contains(Version) Then
			Dim Action As IDocumentAction
			Dim Config As New Dictionary(Of String, Object)
			'Need to build the createfeature contract here otherwise the view would need to reference Renvetro.Core.Resources
			Config.Add("CurrentDocument", DocumentInfo.Document)
			Try
				' Only ApplicationException is turned into DocumentActionException; other
				' exceptions from the factory pass through unchanged.
				Action = ResourceFactory.GetObject(Of IDocumentAction)(New Xml.XmlNodeReader(Xml), Config)
			Catch ex As ApplicationException
				Throw New Document.DocumentActionException("The selected Add-In component does not contain recognizable data.")
			End Try
			' A Nothing result from the factory runs nothing and raises no error.
			If Not Action Is Nothing Then Action.Run(DocumentInfo)
		Else
			Throw New DocumentActionException("The selected Add-In component is not supported in the current version.")
		End If
	End Sub

	''' <summary>
	''' True on the first string of List1 also found in List2; an empty List1 gives False.
	''' </summary>
	Public Shared Function ListContains(ByVal List1 As List(Of String), ByVal List2 As List(Of String)) As Boolean
		Dim Value As String
		For Each Value In List1
			If List2.Contains(Value) Then
				Return True
			End If
		Next
		Return False
	End Function

End Class
