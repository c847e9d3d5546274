' Keeps one shared array of the HTML tag names p, li and table for other code to read.
Namespace Constant

    Public Class HTMLTagRules

        Public Shared UnNestedHTMLTags As String() = {"p", "li", "table"}

    End Class

End Namespace
