' Page breaking for publishing: none, by chapter, or by item.
Namespace Sections

    Public Enum PublishPageBreaking
        None
        ChapterPageBreaks
        ItemPageBreaks
    End Enum
End Namespace
