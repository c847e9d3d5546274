
''' <summary>
''' Stores or deletes a relation collection's persisted form; SaveRelationNodesXML does this over an
''' XmlElement.
''' </summary>
<CLSCompliant(True)> _
Public Interface ISaveRelationNodesStrategy
    Sub Save(ByVal relationNodes As IRelationNodeCollection)
    Sub Remove()
End Interface
