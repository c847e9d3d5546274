''' <summary>
''' Specifies style information applied to text.
''' </summary>
Public Enum DocFontStyle
    ''' <summary>
    ''' NotSet is 0, the value of an unassigned field, so it means no font style was given.
    ''' </summary>
    NotSet
    ''' <summary>
    ''' Bold text.
    ''' </summary>
    Bold

    ''' <summary>
    ''' Italic text.
    ''' </summary>
    Italic

    ''' <summary>
    ''' Regular text.
    ''' </summary>
    Regular

    ''' <summary>
    ''' Text with a line through it.
    ''' </summary>
    StrikeOut

    ''' <summary>
    ''' Underlined text.
    ''' </summary>
    Underline
End Enum
