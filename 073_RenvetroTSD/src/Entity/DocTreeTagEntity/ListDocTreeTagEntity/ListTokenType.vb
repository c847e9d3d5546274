' Serializable list marker shapes, with NotSet as the default zero value.
Namespace Entity.DocTreeTagEntity.ListDocTreeTagEntity
<Serializable()> _
Public Enum ListTokenType
    NotSet

    Circle_Closed
    Circle_Open
    Square
    Circle
End Enum
End Namespace
