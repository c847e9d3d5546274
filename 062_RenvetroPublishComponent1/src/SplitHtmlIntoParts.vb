' Breaks an HTML string into an ordered list of plain text pieces, ImageWrapper objects for IMG
' tags and TableWrapper objects for TABLE blocks, so each kind can be handled on its own. GetParts
' looks for both tags case-insensitively. Images are split first by GetPartsSub_Images, which
' recurses into GetParts for the text after each tag. GetPartsSub_tables then cuts tables out of
' the remaining string pieces. Closing tags that directly follow an image are removed from the
' text that continues, and a BLOCKQUOTE close among them centers the image.
Imports System.Collections.ObjectModel

Public Class SplitHtmlIntoParts

    Public Shared Function GetParts(ByVal htmlString As String, ByVal embeddedImages As Renvetro.Data.BlobItemCollection) As Collection(Of Object)
        Dim hasImages As Boolean = False
        Dim ret As Collection(Of Object)
        Dim hasTables As Boolean = False
        ' A Nothing input leaves both flags false, so the branch below replaces this empty
        ' collection with one holding a single Nothing entry.
        If htmlString Is Nothing Then
            ret = New Collection(Of Object)
        Else
            hasImages = htmlString.IndexOf("<IMG", StringComparison.OrdinalIgnoreCase) <> -1
            hasTables = htmlString.IndexOf("<TABLE", StringComparison.OrdinalIgnoreCase) <> -1
        End If
        If Not hasImages AndAlso Not hasTables Then
            ret = New Collection(Of Object)()
            ret.Add(htmlString)
        Else
            ' The image recursion already splits tables in the text after each image; the table
            ' pass below passes those wrappers through unchanged.
            If hasImages Then
                ret = GetPartsSub_Images(htmlString, embeddedImages)
            Else
                ret = New Collection(Of Object)
                ret.Add(htmlString)
            End If
            If hasTables Then
                ret = GetPartsSub_tables(ret)
            End If
        End If
        Return ret

    End Function

    ''' <summary>
    ''' Keeps non-string parts as they are and cuts each complete table out of each string.
    ''' "ab&lt;TABLE&gt;x&lt;/TABLE&gt;cd" becomes "ab", a TableWrapper holding
    ''' "&lt;TABLE&gt;x&lt;/TABLE&gt;", and "cd"; a table at the very start adds an empty string
    ''' before it. An exception ends the walk and returns the parts gathered so far.
    ''' </summary>
    Private Shared Function GetPartsSub_tables(ByVal parts As Collection(Of Object)) As Collection(Of Object)
        Dim ret As New Collection(Of Object)()
        Dim remainingString As String
        Dim tableHTML As String
        Try
            For Each part As Object In parts
                If TypeOf (part) Is String Then
                    Dim partAsStr = CStr(part)
                    Do While partAsStr.IndexOf("<TABLE", StringComparison.OrdinalIgnoreCase) <> -1
                        Dim indexOfTableTag As Integer
                        indexOfTableTag = partAsStr.IndexOf("<TABLE", StringComparison.OrdinalIgnoreCase)
                        Dim indexOfCloseTableTag As Object
                        ' The table ends at the "</TABLE>" matching its opening tag. If none is
                        ' found the rest of the part is kept as text.
                        indexOfCloseTableTag = FindCloseTableTag(partAsStr, indexOfTableTag)
                        If CInt(indexOfCloseTableTag) = -1 Then
                            Exit Do
                        End If

                        remainingString = partAsStr.Substring(0, indexOfTableTag)
                        ret.Add(remainingString)

                        tableHTML = partAsStr.Substring(indexOfTableTag, CInt(indexOfCloseTableTag + Len("</TABLE>") - indexOfTableTag))
                        ret.Add(New TableWrapper(tableHTML))

                        ' 8 is the length of "</TABLE>", so scanning resumes just after the
                        ' closing tag.
                        partAsStr = partAsStr.Substring(CInt(indexOfCloseTableTag + 8))
                    Loop
                    If partAsStr <> "" Then
                        ret.Add(partAsStr)
                    End If
                Else
                    ret.Add(part)
                End If
            Next
        Catch
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' Counts nesting from the tag at openIndex: each &lt;TABLE found before the next close adds
    ''' one, each &lt;/TABLE&gt; removes one, and the close that brings the count to 0 is returned.
    ''' For "&lt;TABLE&gt;&lt;TABLE&gt;&lt;/TABLE&gt;&lt;/TABLE&gt;" the counts go 1, 2, 1, 0 and 22
    ''' is returned.
    ''' </summary>
    Private Shared Function FindCloseTableTag(ByVal html As String, ByVal openIndex As Integer) As Integer
        Dim depth As Integer = 0
        Dim pos As Integer = openIndex
        Do
            Dim nextOpen = html.IndexOf("<TABLE", pos, StringComparison.OrdinalIgnoreCase)
            Dim nextClose = html.IndexOf("</TABLE>", pos, StringComparison.OrdinalIgnoreCase)
            If nextClose = -1 Then Return -1
            If nextOpen <> -1 AndAlso nextOpen < nextClose Then
                depth += 1
                pos = nextOpen + 6
            Else
                depth -= 1
                If depth = 0 Then Return nextClose
                pos = nextClose + 8
            End If
        Loop
    End Function

    ''' <summary>
    ''' Handles only the first IMG tag, up to the next "&gt;", then recurses through GetParts on the
    ''' rest, so later images and tables are split the same way. Leading text is added only when the
    ''' tag does not start at index 0.
    ''' </summary>
    Private Shared Function GetPartsSub_Images(ByVal htmlString As String, ByVal embeddedImages As Renvetro.Data.BlobItemCollection) As Collection(Of Object)
        Dim ret As New Collection(Of Object)()
        Try
            Dim imageStart = htmlString.IndexOf("<IMG", StringComparison.OrdinalIgnoreCase)
            Dim imageEnd = htmlString.IndexOf(">", imageStart, StringComparison.OrdinalIgnoreCase)

            Dim part1 As String = Nothing
            If imageStart > 0 Then
                part1 = htmlString.Substring(0, imageStart)
            End If
            If part1 IsNot Nothing Then
                ret.Add(part1)
            End If
            Dim imagePart As ImageWrapper = Nothing
            Dim part2 As String = htmlString.Substring(imageStart, imageEnd - imageStart + 1)
            If part2 IsNot Nothing Then
                imagePart = New ImageWrapper(part2, embeddedImages)
                ret.Add(imagePart)
            End If
            Dim part3 As String = htmlString.Substring(imageEnd + 1, htmlString.Length - (imageEnd + 1))
            ' Closing tags right after the image are taken off part3 before the recursion; a
            ' BLOCKQUOTE close among them centers the image.
            Dim hackString = TweakStringParts(part1, part3)
            If imagePart IsNot Nothing AndAlso hackString.IndexOf("</BLOCKQUOTE", StringComparison.OrdinalIgnoreCase) > -1 Then
                imagePart.Alignment = C1.C1Preview.AlignHorzEnum.Center
            End If
            Dim part3Objects As Collection(Of Object) = GetParts(part3, embeddedImages)
            If part3Objects IsNot Nothing Then
                For Each o As Object In part3Objects
                    ret.Add(o)
                Next
            End If
        Catch ex As Exception
            ' On failure the whole input is returned as text, in place of any pieces already added.
            ret.Clear()
            If htmlString IsNot Nothing Then
                ret.Add(htmlString)
            End If
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Returns the run of closing tags at the start of part3 and, through the ByRef arguments,
    ''' moves it from part3 onto the end of part1. For "&lt;/P&gt;&lt;/BLOCKQUOTE&gt;rest" it
    ''' returns "&lt;/P&gt;&lt;/BLOCKQUOTE&gt;" and leaves part3 as "rest".
    ''' </summary>
    Private Shared Function TweakStringParts(ByRef part1 As String, ByRef part3 As String) As String
        'OrphanedCloseTag deals with a sequence of 1 or more closing tags that have an opening
        'tag in the image string tag, like "</P></BLOCKQUOTE"
        'There is a similar OrphanedOpenTag which is currently disabled

        Dim tweakString As String = ""
        Dim orphanedCloseTag As String = GetOrphanedCloseTags(part3)
        If orphanedCloseTag <> "" Then
            part1 &= orphanedCloseTag
            part3 = Right(part3, Len(part3) - Len(orphanedCloseTag))
        Else
            If tweakString <> "" Then
                part1 = Left(part1, Len(part1) - Len(tweakString))
                part3 = part3 & tweakString
            End If
        End If
        Return orphanedCloseTag
    End Function

    ''' <summary>
    ''' Collects consecutive closing tags starting exactly at startPos, recursing after each "&gt;";
    ''' anything else there, even a space, ends the run. A string shorter than two characters gives
    ''' an empty result.
    ''' </summary>
    Private Shared Function GetOrphanedCloseTags(ByVal htmlString As String, Optional ByVal startPos As Integer = 0) As String
        Dim ret As String = ""
        If startPos < htmlString.Length - 1 AndAlso htmlString.Substring(startPos, 2) = "</" Then
            For i = startPos + 2 To Len(htmlString) - 1
                If htmlString.Substring(i, 1) = ">" Then
                    ret = htmlString.Substring(startPos, i - startPos + 1)
                    ret += GetOrphanedCloseTags(htmlString, i + 1)
                    Exit For
                End If
            Next
        End If
        Return ret
    End Function

    Private Shared Function GetOrphanedOpenTags(ByVal htmlString As String, Optional ByVal startPos As Integer = 0) As String
        Dim ret As String = ""
        If startPos > -1 AndAlso htmlString.Substring(startPos, 1) = ">" Then
            For i = startPos - 1 To 0 Step -1
                If htmlString.Substring(i, 1) = "<" Then
                    ret = htmlString.Substring(startPos - i, startPos - i + 1)
                    ret = GetOrphanedCloseTags(htmlString, i - 1) & ret
                    Exit For
                End If
            Next
        End If
        Return ret
    End Function
End Class

''' <summary>
''' Holds a slice of HTML from an opening TABLE tag to its matching close, both included, so callers
''' can tell tables apart from plain string parts.
''' </summary>
Public Class TableWrapper
    Public TableHTML As String

    Public Sub New(ByVal tableHTML As String)
        Me.TableHTML = tableHTML
    End Sub
End Class
