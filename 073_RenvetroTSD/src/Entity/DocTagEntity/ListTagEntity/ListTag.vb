Imports Renvetro.TSD.Entity
Namespace Entity.DocTagEntity.ListTagEntity

''' <summary>
''' List item tag; it dispatches to visitListItemListTag rather than to any ListTag-level visit.
''' </summary>
<Serializable()> _
Public Class ListItemListTag
    Inherits ListTag
    'ListTag tags are case insensitive, and should be handled as so
    Public Overrides ReadOnly Property Name() As String
        Get
            Return MyBase.Name.ToLower
        End Get
    End Property
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTagVisitor) As Object
        Return visitor.visitListItemListTag(Me)
    End Function
End Class
End Namespace
Namespace Entity.DocTagEntity
''' <summary>
''' Base for list tags; each subclass supplies its own Accept so the visitor is told the concrete
''' list kind.
''' </summary>
<Serializable()> _
Public MustInherit Class ListTag
    Inherits DocTag
    'ListTag tags are case insensitive, and should be handled as so
    Public Overrides ReadOnly Property Name() As String
        Get
            Return MyBase.Name.ToLower
        End Get
    End Property
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTagVisitor) As Object
        'Not implemented by this abstract class
    End Function

End Class
End Namespace
