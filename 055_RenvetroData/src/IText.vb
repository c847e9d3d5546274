''' <summary>
''' Anything that exposes a single readable and writable Text string.
''' </summary>
Public Interface IText

    Property [Text]() As String

End Interface
