Imports Renvetro.TSD.Entity
Namespace Entity.DocTagEntity
<Serializable()> _
Public Class TableTag
    Inherits DocTag
    'tableTag tags are case insensitive, and should be handled as so
    Public Overrides ReadOnly Property Name() As String
        Get
            ' Lowercased after the base trim, so TABLE and table compare equal.
            Return MyBase.Name.ToLower
        End Get
    End Property
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTagVisitor) As Object
        Return visitor.visitTableTag(Me)
    End Function

End Class
End Namespace
