''' <summary>
''' Declares a search over items, with a caller-supplied delegate scoring one term against one item.
''' </summary>
Public Interface ISearcher(Of T)

    Delegate Function ObjectSearcher(ByVal Term As String, ByVal [Object] As T) As Integer

    Function FindResults(ByVal SearchString As String, _
         ByVal SearchItems As IEnumerable(Of T), _
         ByVal ObjectSearchPointer As ObjectSearcher) As IEnumerable(Of T)

End Interface
