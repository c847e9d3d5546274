' Contract for a producer that builds a BlobItem when Create is called.
Imports Renvetro.Data

Public Interface IPublishText
    Function Create() As BlobItem

End Interface
