Imports Renvetro.TSD.Entity
Namespace Entity.DocTagEntity.ListTagEntity

''' <summary>
''' Ordered list tag; dispatches to visitOrderedListTag so visitors can treat it apart from
''' unordered lists.
''' </summary>
<Serializable()> _
Public Class OrderedListTag
    Inherits ListTag
    'OrderedListTag tags are case insensitive, and should be handled as so
    Public Overrides ReadOnly Property Name() As String
        Get
            Return MyBase.Name.ToLower
        End Get
    End Property
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTagVisitor) As Object
        Return visitor.visitOrderedListTag(Me)
    End Function
End Class
''' <summary>
''' Unordered list tag; dispatches to visitUnOrderedListTag so visitors can treat it apart from
''' ordered lists.
''' </summary>
<Serializable()> _
Public Class UnOrderedListTag
    Inherits ListTag
    'OrderedListTag tags are case insensitive, and should be handled as so
    Public Overrides ReadOnly Property Name() As String
        Get
            Return MyBase.Name.ToLower
        End Get
    End Property
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTagVisitor) As Object
        Return visitor.visitUnOrderedListTag(Me)
    End Function
End Class
End Namespace
