''' <summary>
''' For each Title, picks the first Text whose condition holds and applies it to the item named by
''' the title's Key through an UpdateTitle action. Before that, it replaces any #token# in the text
''' with values from ContentFacts. A condition lists comma-separated fact names and holds when any
''' of those facts is True in Facts. An entry with no condition always holds.
''' </summary>
Public Class UpdateTitles
    Implements Renvetro.Document.IDocumentAction

    Public Titles As Renvetro.Document.Titles
    Public Facts As IDictionary(Of String, Boolean)
    Public ContentFacts As IDictionary(Of String, String)
    Public DynamicTitlesOnly As Boolean = False
    Public IgnoreCustomTitles As Boolean

    Public Sub Run(ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs) Implements Renvetro.Document.IDocumentAction.Run
        For Each t As Renvetro.Document.Title In Me.Titles
            For Each item As Renvetro.Document.Text In t
                If item.If Is Nothing Then
                    ' With DynamicTitlesOnly, a title that has a single entry is not applied
                    ' through an unconditional entry. Continue For moves on to the next entry, so
                    ' a title with one unconditional entry is never applied.
                    If Me.DynamicTitlesOnly AndAlso t.Count <= 1 Then Continue For
                    Me.UpdateTitle(t.Key, item.Data, DocumentInfo)
                    Exit For
                Else
                    Dim factNames As String() = item.If.Split(","c)
                    ' The flag is overwritten by each fact, so it ends True only if some fact is
                    ' True. For "A,B" with A False and B True, A sets False and B sets True. Names
                    ' are not trimmed, so "A, B" looks up " B", and a missing name makes the
                    ' dictionary indexer throw KeyNotFoundException.
                    Dim anyFactTrue As Boolean = True
                    For Each f As String In factNames
                        If Me.Facts(f) Then
                            anyFactTrue = True
                            Exit For
                        Else
                            anyFactTrue = False
                        End If
                    Next
                    If anyFactTrue Then
                        Me.UpdateTitle(t.Key, item.Data, DocumentInfo)
                        ' Exit For stops at the first matching entry, so entry order sets
                        ' priority.
                        Exit For
                    End If
                End If
            Next
        Next
    End Sub

    Private Sub UpdateTitle(ByVal Key As String, ByVal Title As String, ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs)
        Dim u As New Renvetro.Document.UpdateTitle
        u.IgnoreCustomTitles = Me.IgnoreCustomTitles
        u.ItemKey = Key
        u.Title = ReplaceTokens(Title, ContentFacts)
        u.Run(DocumentInfo)
    End Sub

    ''' <summary>
    ''' Splits on '#', so pieces at odd positions are token names. Example: "Plan for #Region# now"
    ''' with Region mapped to "North" splits into "Plan for ", "Region" and " now", which gives
    ''' "Plan for North now". An unknown name is written back with its leading '#', and the flag
    ''' stays set. So "a#x#b" with no tokens comes back as "a#x#b".
    ''' </summary>
    Private Shared Function ReplaceTokens(ByVal Text As String, ByVal Tokens As IDictionary(Of String, String)) As String
        Dim tokenNames As String() = Text.Split("#"c)
        ' Text without '#' is returned as is, so Tokens is not touched.
        If tokenNames.Length = 1 Then Return Text
        Dim builder As New System.Text.StringBuilder
        Dim shouldHaveToken As Boolean = False
        For Each s As String In tokenNames
            If shouldHaveToken AndAlso Tokens.ContainsKey(s) Then
                builder.Append(Tokens.Item(s))
                shouldHaveToken = Not shouldHaveToken
            ElseIf shouldHaveToken Then
                builder.Append("#")
                builder.Append(s)
            Else
                builder.Append(s)
                shouldHaveToken = Not shouldHaveToken
            End If
        Next
        Return builder.ToString
    End Function
End Class
