' Describes one border line as a colour and a width, both taken from the constructor arguments.
Imports System.Drawing

#Region "Implements"
Imports Renvetro.TSD.Interfaces

Imports Renvetro.TSD.Entity.StyleStateEntity
#End Region


Namespace Entity.DocStyleEntity

    <Serializable()> _
    Public Class LineDefinition

        Public LineColor As StyleType(Of Color) = New StyleType(Of Color)

        Public LineWidth As StyleType(Of DocUnit) = New StyleType(Of DocUnit)

        Public Sub New(ByVal lineColorValue As Color, ByVal lineWidthValue As DocUnit)

            ' Field initializers run before this constructor body, so these assignments replace
            ' whatever the parameterless StyleType constructors set.
            Me.LineColor.Value = lineColorValue

            Me.LineWidth.Value = lineWidthValue

        End Sub

    End Class

End Namespace
