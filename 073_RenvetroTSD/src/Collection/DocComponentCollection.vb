' Gives the document component tree a named, serializable list type for child components.
Imports System.Collections.Generic

Imports Renvetro.TSD.Entity.DocComponentEntity

Namespace Collection


    <Serializable()> _
    Public Class DocComponentCollection
        Inherits List(Of DocComponent)

    End Class

End Namespace
