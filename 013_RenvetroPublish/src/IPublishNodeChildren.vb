''' <summary>
''' Exposes a node's children as a settable PublishNodeCollection.
''' </summary>
Public Interface IPublishNodeChildren

    Property Nodes() As PublishNodeCollection

End Interface
