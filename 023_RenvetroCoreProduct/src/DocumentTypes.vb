' Typed Items collection of DocumentType entries, with no members of its own.
Imports Renvetro.Collections

Public Class DocumentTypes
	Inherits Items(Of DocumentType)
End Class
