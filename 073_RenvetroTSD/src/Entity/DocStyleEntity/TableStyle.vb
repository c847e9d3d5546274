' Holds table style values. Cell padding and spacing default to a DocUnit of "0", and column and
' row span default to 1, each until it is set or inherited through StyleType.
Imports Renvetro.TSD.Entity
Namespace Entity.DocStyleEntity
<Serializable()> _
Public Class TableStyle
    Inherits StyleStateEntity.DocumentStyleBase
    Public CellPadding As New Interfaces.StyleType(Of DocUnit)(New DocUnit("0"))
    Public CellSpacing As New Interfaces.StyleType(Of DocUnit)(New DocUnit("0"))
    Public ColSpan As New Interfaces.StyleType(Of Integer)(1)
    Public RowSpan As New Interfaces.StyleType(Of Integer)(1)
End Class
End Namespace
