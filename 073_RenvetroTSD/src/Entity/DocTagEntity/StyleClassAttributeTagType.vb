Namespace Entity.DocTagEntity
    ''' <summary>
    ''' The named values start at 1, so the default value 0 matches no named member.
    ''' </summary>
    <Serializable()> _
    Public Enum StyleClassAttributeTagType As Integer
        INLINE = 1
        LIST = 2
    End Enum

End Namespace
