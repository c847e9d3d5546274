' Gives document tree tags a named, serializable list type with no added behaviour.
Imports System.Collections.Generic
Imports Renvetro.TSD.Entity.DocTreeTagEntity

Namespace Collection


    <Serializable()> _
    Public Class DocTreeTagCollection
        Inherits List(Of DocTreeTag)

    End Class

End Namespace
