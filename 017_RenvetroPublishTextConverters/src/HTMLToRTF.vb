Option Explicit 

Imports System.Drawing

''' <summary>
''' Converts a HTML string to RTF source.
''' </summary>
Public Class HTMLtoRTF
    Inherits TextConverter


    Private _defaultFont As Font

    Public Sub New()
    
    End Sub

    Public Sub New(ByVal defaultFont As Font)
        Me.DefaultFont = defaultFont
    End Sub

    Public Overrides Function Convert(ByVal inputText As String) As String
        ' Empty input gives Nothing, not an empty RTF document, so callers must handle a Nothing
        ' result.
        If CheckForContent(inputText) = False Then
            Return Nothing
        End If

        ' The HTML is cleaned and wrapped in the default font before parsing, so the font tags
        ' reach the RTF parser as ordinary markup.
        inputText = AdjustHTML(inputText)

        Dim rtp As New ActiveUp.RTF.Html2Rtf

        rtp.PreserveTableWidth = True

        Dim strRTF As String = rtp.Parse(inputText) 'convert to RTF

        Return strRTF

    End Function

    ''' <summary>
    ''' Content means any character outside a tag other than a carriage return, tab or space. An
    ''' entity such as &amp;nbsp; therefore counts as content.
    ''' </summary>
    Private Function CheckForContent(ByVal inputText As String) As Boolean

        Dim HasContent As Boolean = False 'assume NO content unless proven otherwise

        ' Only line feeds are removed here. Carriage returns are skipped inside the loop.
        inputText = Replace(inputText, vbLf, "") 'remove ALL linefeeds as they are irrelevant

        Select Case inputText

            ' This match is case sensitive, so "<p></p>" is checked by the loop instead. It still
            ' has no content.
            Case Nothing, "<P></P>", ""
                'has no content

            Case Else

                Dim strCleanedHTML As String

                strCleanedHTML = ""

                Dim intLenOfHTML As Integer = inputText.Length - 1

                Dim intI As Integer

                Dim blnInATag As Boolean = False 'assume we are NOT in a tag to begin with

                For intI = 0 To intLenOfHTML

                    Select Case inputText.Substring(intI, 1)

                        Case "<"
                            'start of HTML tag
                            blnInATag = True

                        Case ">"
                            'end of HTML tag
                            blnInATag = False
                            'skip it
                            Exit Select

                        Case vbCr
                            'we'll ignore vbcrlf (we are only concerned here if we find actual content)
                            Exit Select

                        Case vbTab
                            'skip
                            Exit Select

                        Case Chr(32)
                            'skip these, not content
                            Exit Select

                        Case Else
                            'check if in a tag
                            If blnInATag = False Then
                                'found content
                                HasContent = True
                                ' The first content character is enough, so the rest of the string
                                ' is not scanned.
                                GoTo ExitHere
                            End If


                    End Select

                Next

        End Select

ExitHere:

        Return HasContent

    End Function

    Private Function AdjustHTML(ByVal html As String) As String

        html = AdjustHTML_Lists(html)

        ' CompareMethod.Text also matches "<p>". Only bare tags change, so a paragraph that
        ' already has attributes keeps its alignment.
        html = Replace(html, "<P>", "<P align=left>", 1, -1, CompareMethod.Text)

        'apply the default font (if any)

        Dim fontHTML() As String = GetDefaultFontHTMLStrings(Me.DefaultFont)

        ' Without a default font both parts are empty and the HTML passes through unchanged.
        html = fontHTML(0) & html & fontHTML(1)

        Return html

    End Function

    ''' <summary>
    ''' Removes a "&lt;/p&gt;" only when the next tag is "&lt;ol" or "&lt;ul". Any exception returns
    ''' the input unchanged.
    ''' </summary>
    Private Function AdjustHTML_Lists(ByVal html As String) As String

        'get rid of the </P> tags that RadEditor Pro erroneously adds before lists

        Try

            ' This needs "<UL>" or "<OL>" with no attributes. A list written only as "<ul
            ' class=...>" skips the cleanup.
            If html.LastIndexOf("<UL>", StringComparison.OrdinalIgnoreCase) > -1 Or html.LastIndexOf("<OL>", StringComparison.OrdinalIgnoreCase) > -1 Then

                Dim strUpdatedHTML As String = ""

                Dim intLenOfHTML As Integer = html.Length - 1

                Dim intI As Integer
                Dim strChar As String

                For intI = 0 To intLenOfHTML

                    If html.Substring(intI, 1) = "<" AndAlso html.Substring(intI, 4).ToLower = "</p>" Then
                        'skip this char as it is a <P> inserted by RadEditor erroneously
                        Dim strTag As String = ""
                        Dim intJ As Integer
                        ' Only characters other than letters, digits, '.', ';' and '>' may sit
                        ' between "</p>" and the next tag. Whitespace is allowed, but any text
                        ' keeps the "</p>".
                        For intJ = intI + 4 To intLenOfHTML
                            strChar = html.Substring(intJ, 1)
                            If strTag = "" Then
                                'catch element tags only
                                Select Case strChar
                                    Case "<" 'begin tag
                                        strTag = strChar
                                    Case "A" To "Z" 'element letter
                                        Exit For
                                    Case "a" To "z" 'element letter
                                        Exit For
                                    Case "0" To "9" 'numeric element
                                        Exit For
                                    Case "." 'ignore
                                        Exit For
                                    Case ";" 'ignore
                                        Exit For
                                    Case "." 'ignore
                                        Exit For
                                    Case ">" 'ignore
                                        Exit For
                                End Select
                            Else
                                strTag &= strChar
                                'check for end of tag
                                If Len(strTag) = 3 Then
                                    Select Case LCase(strTag)
                                        Case "<ol", "<ul"
                                            'ignore this char
                                            intI += 4
                                            Exit For
                                        Case Else
                                            'exit for loop
                                            Exit For
                                    End Select
                                End If
                            End If
                        Next
                    End If

                    If intI <= intLenOfHTML Then
                        strUpdatedHTML &= html.Substring(intI, 1)
                    End If

                Next

                Return strUpdatedHTML

            Else
                'no lists, return HTML as passed
                Return html
            End If

        Catch
            'return html as passed
            Return html

        End Try

    End Function

    Public Overrides Sub Convert(ByVal inputStream As System.IO.Stream, ByVal outputStream As System.IO.Stream)
        MsgBox("Not implemented yet")
    End Sub

    ''' <summary>
    ''' Each closing tag is prepended, so the closings come out in reverse order. For bold and
    ''' italic this gives "&lt;STRONG&gt;&lt;EM&gt;&lt;FONT ...&gt;" and
    ''' "&lt;/FONT&gt;&lt;/EM&gt;&lt;/STRONG&gt;".
    ''' </summary>
    Private Function GetDefaultFontHTMLStrings(ByVal font As Font) As String()
        'returns 2 strings - a first string of all the opening html tags necessary and a second string of the matching closing tags

        Dim fontHTMLFirstPart As String = ""
        Dim fontHTMLSecondPart As String = ""


        If Not Me.DefaultFont Is Nothing Then

            If Me.DefaultFont.Bold = True Then
                fontHTMLFirstPart &= "<STRONG>"
                fontHTMLSecondPart = "</STRONG>" & fontHTMLSecondPart
            End If

            If Me.DefaultFont.Italic = True Then
                fontHTMLFirstPart &= "<EM>"
                fontHTMLSecondPart = "</EM>" & fontHTMLSecondPart
            End If

            If Me.DefaultFont.Underline = True Then
                fontHTMLFirstPart &= "<U>"
                fontHTMLSecondPart = "</U>" & fontHTMLSecondPart
            End If

            'have to put the font name/size stuff in alst since otherwise the namespace font tags can sometimes get messed up 
            'when the stuff within the font tags themselves becomes 'isolated' like if a bold tag is placed INSIDE the font
            'tags BUT then other font tags are placed OUTSIDE the font tags.

            fontHTMLFirstPart &= "<FONT face=""" & DefaultFont.Name & """ size=" & Me.GetHTMLFontSize(Me.DefaultFont) & ">"
            fontHTMLSecondPart = "</FONT>" & fontHTMLSecondPart

        End If

        Return New String() {fontHTMLFirstPart, fontHTMLSecondPart}

    End Function

    Property DefaultFont() As Font
        Get
            Return _defaultFont
        End Get
        Set(ByVal Value As Font)
            _defaultFont = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps points to HTML sizes 1 to 7. Sizes 11 to 13 fall through to "3", so 12 pt gives "3".
    ''' Fractional sizes are rounded to an Integer before the ranges apply.
    ''' </summary>
    Private Function GetHTMLFontSize(ByVal font As Font) As String
        'converts a vb font size to the equivalent HTML code

        Dim intSize As Integer
        intSize = Val(font.Size)
        Select Case intSize
            Case 0 To 8
                Return "1"
            Case 9 To 10
                Return "2"
            Case 14 To 16
                Return "4"
            Case 17 To 20
                Return "5"
            Case 21 To 30
                Return "6"
            Case Is > 30
                Return "7"
            Case Else
                Return "3"
        End Select

    End Function


End Class
