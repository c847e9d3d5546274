''' <summary>
''' Provides a substring replace with optional culture-aware, case-insensitive matching, and a
''' numeric check based on Double.TryParse.
''' </summary>
Public Class StringHelper

    Public Shared Function Replace(ByVal source As String, ByVal oldValue As String, ByVal newValue As String, ByVal ignoreCase As Boolean) As String

        Dim location As Integer
        Dim start As Integer = 0
        Dim oldValueLength As Integer = oldValue.Length
        Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder

        ' An empty search value returns the source unchanged, since IndexOf would otherwise match
        ' at the same position forever.
        If oldValueLength = 0 Then Return source

        Do
            If ignoreCase = True Then
                location = source.IndexOf(oldValue, start, StringComparison.CurrentCultureIgnoreCase)
            Else
                location = source.IndexOf(oldValue, start)
            End If
            If (location < 0) Then
                builder.Append(source.Substring(start))
                Exit Do
            End If
            builder.Append(source.Substring(start, (location - start)))
            builder.Append(newValue)
            ' Searching resumes after the match, so inserted text is never rescanned:
            ' Replace("aaa", "a", "aa", False) gives "aaaaaa".
            start = (location + oldValueLength)
        Loop

        Return builder.ToString

    End Function

    Public Shared Function IsNumeric(ByVal value As String) As Boolean

        Dim number As Double
        ' TryParse uses the current culture; Nothing or unparsable text gives False.
        Return Double.TryParse(value, number)

    End Function

End Class
