''' <summary>
''' Exposes one read-write Boolean, InternalFactIsQualified, for implementers to hold.
''' </summary>
Public Interface IInternalFactIsQualified
    Property InternalFactIsQualified() As Boolean
End Interface
