Partial Public Class Product

	''' <summary>
	''' Returned the ContextSensitive Helptext attached to this paticular View
	''' </summary>
	Public Function GetContextText(ByVal ContextId As String) As String Implements IProduct.GetContextText

		Dim Resource As String
		Dim Path As String

		' Keys take these forms. "Intro" reads ContextText.xml at Key='Intro'. "Help:Intro"
		' reads Help.xml. "Help:" reads Help.xml with no path. A limit of 2 keeps any further
		' colons in the key part.
		Dim Lengths() As String = Split(ContextId, ":", 2)
		If Lengths.Length = 1 Then
			'Default value
			Resource = "ContextText.xml"
			Path = "/*/*[@Key='" & Lengths(0) & "']" 'The root element object element is used
		Else
			Resource = Lengths(0)
			If Not Resource.EndsWith(".xml", StringComparison.CurrentCultureIgnoreCase) Then
				Resource = Resource & ".xml"
			End If

			If String.IsNullOrEmpty(Lengths(1)) Then
				Path = Nothing
			Else
				Path = "/*/*[@Key='" & Lengths(1) & "']" 'The root element object element is used
			End If
		End If

		Try
			Using Reader As System.Xml.XmlReader = Resources.GetResourceXml(Resource, Path)
				' This returns the text content of the element that was found.
				Return Reader.ReadElementString
			End Using
		Catch ex As Renvetro.Resources.ResourceNotFoundException
			' A missing resource is reported with the full ContextId.
			Throw New ViewNotFoundException(ContextId, ex)
		End Try

	End Function


End Class
