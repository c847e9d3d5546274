' Pairs a resolve strategy with an Execute step that takes one tag and its surrounding tag
' collection.
Imports Renvetro.Tsd.Entity
Imports Renvetro.TSD.Collection
Namespace Interfaces
Public Interface ITagResolveFactory
    ReadOnly Property TagResolveStrategy As ITagResolveStrategy
    Sub Execute(Tag As Entity.DocTagEntity.DocTag, TagContext As Collection.DocTagCollection)
End Interface
End Namespace
