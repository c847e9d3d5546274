''' <summary>
''' Rules are looked up by string key through Contains; this interface has no indexer.
''' </summary>
Public Interface IRuleCollection
    Inherits System.Collections.ICollection
    Property ID() As String
    Function Contains(ByVal key As String) As Boolean
End Interface
