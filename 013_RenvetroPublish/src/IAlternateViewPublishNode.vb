''' <summary>
''' Marks publish nodes for which the visitor also requests alternate-view siblings.
''' </summary>
Public Interface IAlternateViewPublishNode

    Property Is2ndYear() As Boolean

End Interface
