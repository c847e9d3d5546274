' Gives read-only access to a current tag, a resolution tag, and the tag collections for before
' and after resolution.
Imports Renvetro.Tsd.Entity
Imports Renvetro.TSD.Collection
Namespace Interfaces
Public Interface ITagResolveStrategy
    ReadOnly Property CurrentTag As DocTagEntity.DocTag
    ReadOnly Property ResolutionTag As DocTagEntity.DocTag
    ReadOnly Property ResolutionPreFormation As DocTagCollection
    ReadOnly Property ResolutionPostFormation As DocTagCollection

End Interface
End Namespace
