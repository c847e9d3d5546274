' Holds padding as one overall value and four per-side values. Each value returns its own setting
' once assigned, otherwise its parent's, and otherwise a DocUnit of "0".
Imports Renvetro.TSD.Entity
Namespace Entity.DocStyleEntity
<Serializable()> _
Public Class Padding
    Inherits StyleStateEntity.DocumentStyleBase
    Public All As New Interfaces.StyleType(Of DocUnit)(New DocUnit("0"))
    Public TOP As New Interfaces.StyleType(Of DocUnit)(New DocUnit("0"))
    Public BOTTOM As New Interfaces.StyleType(Of DocUnit)(New DocUnit("0"))
    Public RIGHT As New Interfaces.StyleType(Of DocUnit)(New DocUnit("0"))
    Public LEFT As New Interfaces.StyleType(Of DocUnit)(New DocUnit("0"))
End Class
End Namespace
