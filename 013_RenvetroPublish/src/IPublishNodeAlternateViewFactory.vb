' Contract for building alternate views of a data item inside a given section node. There is one
' method each for the actual, second-year and variance views, and each returns a new PublishNode.
Imports Renvetro.Data

Public Interface IPublishNodeAlternateViewFactory

    Function CreatePublishNodeActual(ByVal item As IDataItem, _
                                                                        ByVal publishSectionNode As PublishSectionNode) As PublishNode


    Function CreatePublishNode2ndYear(ByVal item As IDataItem, _
                                                           ByVal publishSectionNode As PublishSectionNode) As PublishNode

    Function CreatePublishNodeVariance(ByVal item As IDataItem, _
                                                    ByVal publishSectionNode As PublishSectionNode) As PublishNode

End Interface
