''' <summary>
''' Selects one of five table formats, with HTML as the zero value.
''' </summary>
Public Enum TableFormat
        HTML
        RTF
        XML
        Tab
        CSV
    End Enum
