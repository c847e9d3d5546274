' Groups an image's horizontal and vertical spacing, each a new ImageSpace, with an alignment that
' defaults to Middle.
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Entity.StyleStateEntity

Namespace Entity.DocStyleEntity

    <Serializable()> _
    Public Class ImageStyle
        Inherits DocumentStyleBase

        Public HSpace As StyleType(Of ImageSpace) = New StyleType(Of ImageSpace)(New ImageSpace)

        Public VSpace As StyleType(Of ImageSpace) = New StyleType(Of ImageSpace)(New ImageSpace)

        Public Align As StyleType(Of ImageAlign) = New StyleType(Of ImageAlign)(ImageAlign.Middle)

    End Class

End Namespace
