''' <summary>
''' A Text string paired with a BlobItemCollection of blobs.
''' </summary>
Public Interface ITextImagesEmbedded

    Property [Text]() As String

    Property Blobs() As BlobItemCollection

End Interface
