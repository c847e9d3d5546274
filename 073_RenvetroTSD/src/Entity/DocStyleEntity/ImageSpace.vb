' Holds image spacing as five web Unit settings, one All value and one for each side, all starting
' at zero.
Imports System.Web.UI.WebControls

#Region "Implements"
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Entity.StyleStateEntity

#End Region

Namespace Entity.DocStyleEntity

    <Serializable()> _
    Public Class ImageSpace
        Inherits DocumentStyleBase

        ''' <summary>
        ''' All is a separate field, and nothing in this class copies it onto TOP, BOTTOM, RIGHT or
        ''' LEFT.
        ''' </summary>
        Public All As StyleType(Of Unit) = New StyleType(Of Unit)(New Unit(0))

        Public TOP As StyleType(Of Unit) = New StyleType(Of Unit)(New Unit(0))

        Public BOTTOM As StyleType(Of Unit) = New StyleType(Of Unit)(New Unit(0))

        Public RIGHT As StyleType(Of Unit) = New StyleType(Of Unit)(New Unit(0))

        Public LEFT As StyleType(Of Unit) = New StyleType(Of Unit)(New Unit(0))

    End Class

End Namespace
