''' <summary>
''' Rules are looked up by string key through Contains and the indexer.
''' </summary>
Public Interface IRuleCollection
    Inherits System.Collections.ICollection
    Property ID() As String
    Default Property Item(ByVal index As Integer) As IRule
    Default Property Item(ByVal key As String) As IRule
    Function Contains(ByVal key As String) As Boolean
End Interface
