''' <summary>
''' Defines a base not-found exception and two subclasses that keep the missing path or urn in a
''' public field and build a prefixed message from it.
''' </summary>
Public Class ResourceNotFoundException
    Inherits ApplicationException

    Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class

Public Class ResourcePathNotFoundException
    Inherits ResourceNotFoundException

    Public Path As String

    Sub New(ByVal Path As String)
        MyBase.New("Error finding path: " & Path)
        Me.Path = Path
    End Sub
End Class

Public Class ResourceUrnNotFoundException
    Inherits ResourceNotFoundException

    Public Urn As String

    Sub New(ByVal Urn As String)
        MyBase.New("Urn not found: " & Urn)
        Me.Urn = Urn
    End Sub
End Class
