' Factory identified by ID that turns a data item into a PublishNode and applies properties to a
' section node.
Imports Renvetro.Data

Public Interface IPublishNodeFactory

    Property ID As String

    Function CreatePublishNode(ByVal item As IDataItem) As PublishNode

    Sub ApplySectionProperties(ByVal node As PublishSectionNode)

End Interface
