' Serializable image alignment values, stored as fixed integers zero to four.
Namespace Entity.DocStyleEntity
<Serializable()> _
Public Enum ImageAlign
    Top = 0
    Bottom = 1
    Middle = 2
    Left = 3
    Right = 4
End Enum
End Namespace
