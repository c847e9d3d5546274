' Holds industry records with two numeric codes, two text codes and a description, and tests a
' record against search keywords as whole words.
Imports Renvetro.Data

Public Class Industries
    Inherits List(Of Industry)

End Class

Public Class Industry

    Public NaicCode As Integer
    Public SicCode As Integer
    Public Naic As String
    Public SIC As String
    Public Description As String

    ''' <summary>
    ''' Joins all the fields into one space-padded string and returns True at the first occurrence
    ''' of any key that has a non-alphanumeric character on each side, allowing one trailing "s". So
    ''' "bank" matches "banks" but not "banking". Matching is case-sensitive.
    ''' </summary>
    Public Function Contains(ByVal Keys() As String) As Boolean

        Dim CheckValue As String = " " & NaicCode & " " & SicCode & " " & Naic & " " & SIC & " " & Description & " "
        Dim StartAt As Integer
        Dim CheckKey As String
        For Each CheckKey In Keys

            If CheckValue.Contains(CheckKey) Then

                StartAt = 0
                While CheckValue.IndexOf(CheckKey, StartAt) > 0

                    StartAt = CheckValue.IndexOf(CheckKey, StartAt)
                    If Not Char.IsLetterOrDigit(CheckValue.Substring(StartAt - 1, 1)) Then
                        If Not Char.IsLetterOrDigit(CheckValue.Substring(StartAt + CheckKey.Length, 1)) OrElse (CheckValue.Substring(StartAt + CheckKey.Length, 1).ToLower = "s" AndAlso Not Char.IsLetterOrDigit(CheckValue.Substring(StartAt + CheckKey.Length + 1, 1))) Then
                            Return True
                        End If
                    End If

                    ' Moves past the current occurrence so that the next search finds a later one.
                    StartAt += CheckKey.Length

                End While

            End If
        Next

        Return False

    End Function

End Class
