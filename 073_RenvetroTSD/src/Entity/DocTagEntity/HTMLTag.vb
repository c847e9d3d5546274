Imports Renvetro.TSD.Entity
Namespace Entity.DocTagEntity
<Serializable()> _
Public Class HTMLTag
    Inherits DocTag
    'HTML tags are case insensitive, and should be handled as so
    Public Overrides ReadOnly Property Name() As String
        Get
            ' Lowercased after the base trim, so TD and td compare equal; an empty name stays
            ' empty.
            Return MyBase.Name.ToLower
        End Get
    End Property
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTagVisitor) As Object
        Return visitor.visitHTMLTag(Me)
    End Function
End Class
End Namespace
