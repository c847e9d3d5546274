Imports Renvetro.Fact

''' <summary>
''' What an outline node keeps so its qualification can be re-evaluated without reading its
''' data item again: the item, its qualifier conditions and the facts they read.
''' </summary>
<CLSCompliant(True)> _
Public Interface IOutlineNodeQualifiersCache

    Property CachedDataItem() As IDataItem

    Property Qualifiers() As Renvetro.Expert.ConditionCollection

    Property FactIDs() As Dictionary(Of String, ParseLongID)

End Interface
