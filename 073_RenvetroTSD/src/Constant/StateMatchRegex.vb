' Compiles the style value patterns from StateMatchRules once, as shared case-insensitive regular
' expressions, so every CSS or HTML value test reuses a ready matcher. Each field wraps the
' pattern of the same theme, such as sizes, weights, colours or alignment.
Imports System.Text.RegularExpressions

Namespace Constant

    Public Class StateMatchRegex

        ''' <summary>
        ''' Shared field initializers run when the class is first touched, so an invalid pattern
        ''' would raise a type initialization error at that moment.
        ''' </summary>
        Public Shared sizeRegex As New Regex(StateMatchRules.CSSHTMLSizes, RegexOptions.Compiled Or RegexOptions.IgnoreCase)

        Public Shared styleCodeRegex As New Regex(StateMatchRules.CSSHTMLStyleCode, RegexOptions.Compiled Or RegexOptions.IgnoreCase)

        Public Shared variantRegex As New Regex(StateMatchRules.CSSHTMLVariant, RegexOptions.Compiled Or RegexOptions.IgnoreCase)

        Public Shared weightRegex As New Regex(StateMatchRules.CSSHTMLWeight, RegexOptions.Compiled Or RegexOptions.IgnoreCase)

        ''' <summary>
        ''' With IgnoreCase, values such as "RED" or "RGB(1,2,3)" match the lower-case pattern text.
        ''' </summary>
        Public Shared colorRegex As New Regex(StateMatchRules.CSSHTMLColor, RegexOptions.Compiled Or RegexOptions.IgnoreCase)

        Public Shared alignmentRegex As New Regex(StateMatchRules.CSSHTMLAlignment, RegexOptions.Compiled Or RegexOptions.IgnoreCase)

        Public Shared decorationRegex As New Regex(StateMatchRules.CSSHTMLDecoration, RegexOptions.Compiled Or RegexOptions.IgnoreCase)

        Public Shared textTransformRegex As New Regex(StateMatchRules.CSSHTMLTextTransform, RegexOptions.Compiled Or RegexOptions.IgnoreCase)

    End Class

End Namespace
