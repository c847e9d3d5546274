' Adds no members to its DescriptiveItem base and serves as a distinct type.
Imports Renvetro.Collections

Public Class DocumentType
	Inherits DescriptiveItem
End Class
