' Style entities share this contract: a settable value and presentation type, plus forward and
' reverse closed-tag strings.
Imports Renvetro.TSD.Entity.DocTagEntity
Namespace Entity.DocTagEntity
    Public Interface IStyleEntity
        Property Value() As String
        Property PresentationType() As StyleClassAttributeTagType
        ReadOnly Property ReverseAsClosedTagString() As String
        ReadOnly Property AsClosedTagString() As String
    End Interface
End Namespace
