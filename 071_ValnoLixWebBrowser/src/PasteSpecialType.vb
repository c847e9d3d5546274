''' <summary>
''' Lists three paste-special variants: filtered, formatted or unformatted text.
''' </summary>
Public Enum PasteSpecialType
    FilteredText
    FormattedText
    UnformattedText
End Enum
