' Visitor over parsed flat tags, with one method per tag kind: generic HTML elements, content,
' tables, unordered, ordered and item lists, and images. TagToTreeTagFormationVisitor implements
' it to turn these tags, taken in document order, into a tree.
Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Entity.DocTagEntity
Imports Renvetro.TSD.Entity.DocTagEntity.ListTagEntity

Namespace Interfaces
Public Interface IDocTagVisitor

    Function visitHTMLTag(ByVal docTag As DocTagEntity.HTMLTag) As Boolean

    Function visitContentTag(ByVal docTag As DocTagEntity.ContentTag) As Boolean

    Function visitTableTag(ByVal htmlTag As DocTagEntity.TableTag) As Boolean

    Function visitUnOrderedListTag(ByVal unOrderedListTag As DocTagEntity.ListTagEntity.UnOrderedListTag) As Boolean

    Function visitOrderedListTag(ByVal orderedListTag As DocTagEntity.ListTagEntity.OrderedListTag) As Boolean

    Function visitListItemListTag(ByVal listItemListTag As DocTagEntity.ListTagEntity.ListItemListTag) As Boolean

    Function visitImageListTag(ByVal imageTag As DocTagEntity.ImageTag) As Boolean

End Interface
End Namespace
