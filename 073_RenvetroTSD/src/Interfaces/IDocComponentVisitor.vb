' Callback for objects that process one DocTreeTag and return a Boolean.
Imports Renvetro.TSD.Entity.DocTreeTagEntity
Imports Renvetro.TSD.Entity.DocComponentEntity

Namespace Interfaces
Public Interface IDocComponentVisitor
    Function visitDocTreeTag(ByVal docComponent As DocTreeTag) As Boolean
End Interface
End Namespace
