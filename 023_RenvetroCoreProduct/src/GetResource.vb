''' <summary>
''' Markup extension that returns the stream stored under ResourceId. Resources must also be an
''' IResourceStore, or the cast fails.
''' </summary>
Public Class GetResource
	Implements Xamlish.IMarkupExtension

	Public Resources As Renvetro.Resources.IResources
	Public ResourceId As String

	Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
		Return CType(Me.Resources, Renvetro.Resources.IResourceStore).GetStream(ResourceId)
	End Function
End Class
