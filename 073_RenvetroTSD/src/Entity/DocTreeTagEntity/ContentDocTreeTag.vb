' A tree node for text content. A tree-tag visitor gets its content-specific callback, a component
' visitor gets the shared visitDocTreeTag, and the style is read from and written to the opening
' tag.
Imports Renvetro.TSD.Entity
Namespace Entity.DocTreeTagEntity
<Serializable()> _
Public Class ContentDocTreeTag
    Inherits DocTreeTag
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTreeTagVisitor) As Object
        Return visitor.visitContentDocTreeTag(Me)
    End Function
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocComponentVisitor) As Object
        Return visitor.visitDocTreeTag(Me)
    End Function
    Public Overrides Property Style() As DocStyleEntity.DocStyle
        Get
            Return PreDocTag.Style
        End Get
        Set(ByVal value As DocStyleEntity.DocStyle)
            PreDocTag.Style = value
        End Set
    End Property
End Class

End Namespace
