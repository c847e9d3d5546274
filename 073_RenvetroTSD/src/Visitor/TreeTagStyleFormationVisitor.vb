' Gives each visited tree node its own copy of its start tag's style, linked to the parent's
' style, except for nodes directly inside a table.
Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Entity.DocTagEntity
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Entity.DocTreeTagEntity
Imports Renvetro.TSD.Entity.DocStyleEntity

Namespace Visitor
Public Class TreeTagStyleFormationVisitor
    Implements IDocComponentVisitor

    Private _baseStyle As DocStyle

    Sub New(ByVal baseStyle As DocStyle)
        _baseStyle = baseStyle
    End Sub

    Public Function visitDocTreeTag(ByVal docComponent As DocTreeTag) As Boolean Implements IDocComponentVisitor.visitDocTreeTag

        ' Expects a node that has a parent; children of a table keep their current style.
        If DirectCast(docComponent.Parent, DocTreeTag).Name <> "table" Then
            docComponent.Style = docComponent.PreDocTag.Style.Clone
            docComponent.Style.SetParent(docComponent.Parent.Style)
        End If

    End Function
End Class
End Namespace
