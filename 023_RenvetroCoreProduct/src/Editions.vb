''' <summary>
''' A list of strings with no added members, usable as its own type.
''' </summary>
Public Class Editions
	Inherits List(Of String)
End Class
