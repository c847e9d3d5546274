Imports System.Text.RegularExpressions

''' <summary>
''' Patterns used to read CSS lengths such as "6pt" or "0in" back into numbers.
''' </summary>
Public NotInheritable Class RegexMatchRules

    ''' <summary>
    ''' Group 1 is the number and group 2 the unit of a length: "12pt" gives "12" and "pt".
    ''' </summary>
    Public Shared ReadOnly UnitMatchRule As New Regex("^\s*([-+]?\d*\.?\d+)\s*(pt|px|in|cm|mm|em|ex|pc|%)\s*$", RegexOptions.IgnoreCase)

    ''' <summary>
    ''' Group 1 is the whole token when it is a plain decimal number, such as "6" or "7.5".
    ''' </summary>
    Public Shared ReadOnly DecimalValidationMatchRule As New Regex("^\s*(\d+(\.\d+)?)\s*$")

    Private Sub New()
    End Sub
End Class
