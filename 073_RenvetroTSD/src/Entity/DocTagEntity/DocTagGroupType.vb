Namespace Entity.DocTagEntity
    ''' <summary>
    ''' The group a tag belongs to: a plain markup tag, a style-group tag or an end-group tag.
    ''' </summary>
    <Serializable()> _
    Public Enum DocTagGroupType As Integer
        None = 0
        Style = 1
        End_Tag = 2
    End Enum
End Namespace
