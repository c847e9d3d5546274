''' <summary>
''' Splits the search string into terms, then keeps, in input order, each item the delegate scores
''' above zero for at least one term; Exit For stops checking an item after its first hit, so it is
''' added once. Terms come from turning commas and semicolons into spaces, dropping case-sensitive "
''' and " and " or " connectors, collapsing runs of spaces and skipping empty pieces: "red, blue and
''' green" gives red, blue, green. A blank search string yields no terms and so no results.
''' </summary>
Public Class SimpleSearcher(Of T)
    Implements Renvetro.SampleBrowser.ISearcher(Of T)

    Public Function FindResults(ByVal SearchString As String, ByVal SearchItems As System.Collections.Generic.IEnumerable(Of T), ByVal ObjectSearchPointer As Renvetro.SampleBrowser.ISearcher(Of T).ObjectSearcher) As System.Collections.Generic.IEnumerable(Of T) Implements Renvetro.SampleBrowser.ISearcher(Of T).FindResults
        Dim Results As New List(Of T)
        Dim SearchTerms As String() = SimpleSearcher(Of T).GetSearchTerms(SearchString)

        For Each item As T In SearchItems
            For Each term As String In SearchTerms
                If ObjectSearchPointer.Invoke(term, item) > 0 Then
                    Results.Add(item)
                    Exit For
                End If
            Next
        Next

        Return Results
    End Function

#Region "Shared Methods"

    Private Shared Function GetSearchTerms(ByVal Text As String) As String()
        'basically trim the sentence down to easy recognizable words
        Dim Terms As New List(Of String)

        Text = Text.Replace(","c, " "c)
        Text = Text.Replace(";"c, " "c)
        Text = Replace(Text, " and ", " ")
        Text = Replace(Text, " or ", " ")

        While Text.IndexOf("  ") >= 0
            Text = Text.Replace("  ", " ")
        End While

        For Each Term As String In Text.Split(" "c)
            If Not String.IsNullOrEmpty(Term) Then
                Terms.Add(Term)
            End If
        Next

        Return Terms.ToArray()
    End Function

#End Region


End Class
