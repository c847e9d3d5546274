' Keeps only a font family's name in serializable form, copying it from a
' System.Drawing.FontFamily at construction.
Imports Renvetro.TSD.Entity.StyleStateEntity

Imports System.ComponentModel

<Serializable()> _
 Public Class DocFontFamily

    Private _FamilyName As String

    Public ReadOnly Property Name() As String
        Get
            Return Me._FamilyName
        End Get
    End Property

    Public Sub New(ByVal family As System.Drawing.FontFamily)
        Me._FamilyName = family.Name
    End Sub

End Class
