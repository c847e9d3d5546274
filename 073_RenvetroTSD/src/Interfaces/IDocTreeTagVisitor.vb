' Visitor over built tree nodes, with one method per node kind. Generic elements and content share
' the base DocTreeTag parameter, while tables, lists and images arrive with their own types.
' TreeTagPrunerVisitor and TreeTagTestPlanFormationVisitor implement it and route the typed kinds
' to their element handling.
Imports Renvetro.TSD.Entity.DocComponentEntity
Imports Renvetro.TSD.Entity.DocTreeTagEntity
Imports Renvetro.TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity

Namespace Interfaces
Public Interface IDocTreeTagVisitor

    Function visitHTMLDocTreeTag(ByVal docTreeTag As DocTreeTag) As Boolean

    Function visitContentDocTreeTag(ByVal docTreeTag As DocTreeTag) As Boolean

    Function visitTableDocTreeTag(ByVal tableTreeTag As TableDocTreeTag) As Boolean

    Function visitItemListDocTreeTag(ByVal itemListTreeTag As ItemListDocTreeTag) As Boolean

    Function visitOrderedListDocTreeTag(ByVal orderedListTreeTag As OrderedListDocTreeTag) As Boolean

    Function visitUnOrderedListDocTreeTag(ByVal unOrderedListTreeTag As UnOrderedListDocTreeTag) As Boolean

    Function visitImageDocTreeTag(ByVal imageTreeTag As ImageDocTreeTag) As Boolean
End Interface
End Namespace
