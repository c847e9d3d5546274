' Event arguments carrying a document Id set by the constructor and a Stream field that the
' constructor leaves unset.
Imports Renvetro.Fact
Imports Renvetro.Data

Public Class SeedDocumentEventArgs
    Inherits System.EventArgs

    Public Id As String
    Public Stream As System.IO.Stream
    Public Sub New(ByVal Id As String)
        Me.Id = Id
    End Sub

End Class
