''' <summary>
''' Holds a node's integer position and size for layout.
''' </summary>
Public Class TreeNodeLocation

    Public Width As Integer
    Public Height As Integer
    Public X As Integer
    Public Y As Integer

End Class
