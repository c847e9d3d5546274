Imports System.ComponentModel
Imports Renvetro.Factory

''' <summary>Allows an xml reference to a feature to be specified.  When this object is triggered the first time then, this object will determine the type of feature and launch it.
''' </summary>
<DefaultProperty("Xml")>
Public Class FeatureReference
	Implements Feature.IFeature
	Implements Views.INavigator

	Public ResourceFactory As IResourceFactory
	Public Xml As Xml.XmlElement
	Private WithEvents Feature As Feature.IFeature

	Public Event Shutdown(ByVal sender As Object, ByVal e As EventArgs) Implements Feature.IFeature.Shutdown
	Public Event Navigate As Views.NavigateDelegate Implements Views.INavigator.Navigate

	Public Sub Go(Document As Document.IDocument, ByVal Parent As Object) Implements Feature.IFeature.Go
		' The feature is built only on the first Go, or again after it shuts down, because
		' Shutdown clears it.
		Dim IsNew As Boolean = Feature Is Nothing
		If IsNew Then Feature = ResourceFactory.GetObject(Of Feature.IFeature)(New Xml.XmlNodeReader(Xml), Nothing)
		If IsNew AndAlso TypeOf Feature Is Views.INavigator Then
			' Attaches this object's current Navigate subscribers to the inner feature.
			AddHandler CType(Feature, Views.INavigator).Navigate, NavigateEvent
		End If
		Feature.Go(Document, Parent)
	End Sub

       Private Sub Feature_Shutdown(sender As Object, e As EventArgs) Handles Feature.Shutdown
           ' Re-raised with the inner sender before the reference is dropped, so the next Go
           ' builds a fresh feature.
           RaiseEvent Shutdown(sender, e)
           Feature = Nothing
       End Sub
End Class
