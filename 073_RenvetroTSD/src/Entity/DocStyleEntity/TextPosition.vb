' Serializable vertical text positions: normal is zero, subscript one, superscript two.
Namespace Entity.DocStyleEntity
<Serializable()> _
Public Enum TextPosition
    SUPERSCRIPT = 2
    SUBSCRIPT = 1
    NORMAL = 0
End Enum
End Namespace
