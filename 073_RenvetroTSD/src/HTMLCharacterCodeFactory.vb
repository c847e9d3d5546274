' Turns an HTML character reference into the single character it stands for. The first instance
' built fills a shared list indexed by character code, which holds the named entity for each code
' that has one. Process either finds the trimmed text in that list, so that its index is the code,
' or pulls a numeric code out of an &#n; reference with the shared regex. IsValidCharacterCode
' decides whether Process converts anything.
Imports System.Text.RegularExpressions
Imports System.Collections.Generic
Imports Renvetro.TSD.Interfaces

Public Class HTMLCharacterCodeFactory

    ''' <summary>
    ''' Shared by all instances. The index is the character code and each entry is a
    ''' named entity, or empty where the code has no name.
    ''' </summary>
    Public Shared _CodeLookup As New List(Of String)

    ''' <summary>
    ''' Matches &amp; followed by any number of # signs, then one or more digits and a semicolon,
    ''' with the digits captured in group 1. Both &amp;#65; and &amp;65; match, and a match anywhere
    ''' in the text counts.
    ''' </summary>
    Public Shared _matchRegex As New Regex("&[\#]*([\d]+);", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

    Private Shared Sub BuildCodeLookup()
        ' Only the first construction fills the list. Any later one finds it non-empty and returns
        ' at once.
        If _CodeLookup.Count <> 0 Then Exit Sub
        'Populate a 300 char code-lookup list w/ the found codes

        Dim count As Integer
        ' 0 To 300 is inclusive, so this adds 301 empty slots (indexes 0 through 300) and every
        ' assignment below lands on an existing index.
        For count = 0 To 300
            _CodeLookup.Add("")
        Next

        'BEGIN literal code specification. Let there be no doubt about what they represent.
        _CodeLookup(34) = "&quot;"
        _CodeLookup(38) = "&amp;"
        _CodeLookup(60) = "&lt;"
        _CodeLookup(62) = "&gt;"
        _CodeLookup(193) = "&Aacute;"
        _CodeLookup(225) = "&aacute;"
        _CodeLookup(194) = "&Acirc;"
        _CodeLookup(226) = "&acirc;"
        _CodeLookup(180) = "&acute;"
        _CodeLookup(198) = "&AElig;"
        _CodeLookup(230) = "&aelig;"
        _CodeLookup(192) = "&Agrave;"
        _CodeLookup(224) = "&agrave;"
        _CodeLookup(197) = "&Aring;"
        _CodeLookup(229) = "&aring;"
        _CodeLookup(195) = "&Atilde;"
        _CodeLookup(227) = "&atilde;"
        _CodeLookup(196) = "&Auml;"
        _CodeLookup(228) = "&auml;"
        _CodeLookup(166) = "&brvbar;"
        _CodeLookup(199) = "&Ccedil;"
        _CodeLookup(231) = "&ccedil;"
        _CodeLookup(184) = "&cedil;"
        _CodeLookup(162) = "&cent;"
        _CodeLookup(169) = "&copy;"
        _CodeLookup(164) = "&curren;"
        _CodeLookup(176) = "&deg;"
        _CodeLookup(247) = "&divide;"
        _CodeLookup(201) = "&Eacute;"
        _CodeLookup(233) = "&eacute;"
        _CodeLookup(202) = "&Ecirc;"
        _CodeLookup(234) = "&ecirc;"
        _CodeLookup(200) = "&Egrave;"
        _CodeLookup(232) = "&egrave;"
        _CodeLookup(208) = "&ETH;"
        _CodeLookup(240) = "&eth;"
        _CodeLookup(203) = "&Euml;"
        _CodeLookup(235) = "&euml;"
        _CodeLookup(189) = "&frac12;"
        _CodeLookup(188) = "&frac14;"
        _CodeLookup(190) = "&frac34;"
        _CodeLookup(205) = "&Iacute;"
        _CodeLookup(237) = "&iacute;"
        _CodeLookup(206) = "&Icirc;"
        _CodeLookup(238) = "&icirc;"
        _CodeLookup(161) = "&iexcl;"
        _CodeLookup(204) = "&Igrave;"
        _CodeLookup(236) = "&igrave;"
        _CodeLookup(191) = "&iquest;"
        _CodeLookup(207) = "&Iuml;"
        _CodeLookup(239) = "&iuml;"
        _CodeLookup(171) = "&laquo;"
        _CodeLookup(175) = "&macr;"
        _CodeLookup(181) = "&micro;"
        _CodeLookup(183) = "&middot;"
        _CodeLookup(160) = "&nbsp;"
        _CodeLookup(172) = "&not;"
        _CodeLookup(209) = "&Ntilde;"
        _CodeLookup(241) = "&ntilde;"
        _CodeLookup(211) = "&Oacute;"
        _CodeLookup(243) = "&oacute;"
        _CodeLookup(212) = "&Ocirc;"
        _CodeLookup(244) = "&ocirc;"
        _CodeLookup(210) = "&Ograve;"
        _CodeLookup(242) = "&ograve;"
        _CodeLookup(170) = "&ordf;"
        _CodeLookup(186) = "&ordm;"
        _CodeLookup(216) = "&Oslash;"
        _CodeLookup(248) = "&oslash;"
        _CodeLookup(213) = "&Otilde;"
        _CodeLookup(245) = "&otilde;"
        _CodeLookup(214) = "&Ouml;"
        _CodeLookup(246) = "&ouml;"
        _CodeLookup(182) = "&para;"
        _CodeLookup(177) = "&plusmn;"
        _CodeLookup(163) = "&pound;"
        _CodeLookup(187) = "&raquo;"
        _CodeLookup(174) = "&reg;"
        _CodeLookup(167) = "&sect;"
        _CodeLookup(173) = "&shy;"
        _CodeLookup(185) = "&sup1;"
        _CodeLookup(178) = "&sup2;"
        _CodeLookup(179) = "&sup3;"
        _CodeLookup(223) = "&szlig;"
        _CodeLookup(222) = "&THORN;"
        _CodeLookup(254) = "&thorn;"
        _CodeLookup(215) = "&times;"
        _CodeLookup(218) = "&Uacute;"
        _CodeLookup(250) = "&uacute;"
        _CodeLookup(219) = "&Ucirc;"
        _CodeLookup(251) = "&ucirc;"
        _CodeLookup(217) = "&Ugrave;"
        _CodeLookup(249) = "&ugrave;"
        _CodeLookup(168) = "&uml;"
        _CodeLookup(220) = "&Uuml;"
        _CodeLookup(252) = "&uuml;"
        _CodeLookup(221) = "&Yacute;"
        _CodeLookup(253) = "&yacute;"
        _CodeLookup(165) = "&yen;"
        _CodeLookup(255) = "&yuml;"

    End Sub

    ''' <summary>
    ''' Building an instance is what fills the shared table that IsValidCharacterCode and Process
    ''' search.
    ''' </summary>
    Public Sub New()
        BuildCodeLookup()
    End Sub

    Public Function IsValidCharacterCode(ByVal content As String) As Boolean
        Dim contentTest As String = content.Trim

        ' True when the regex finds a numeric reference anywhere in the trimmed text, or when the
        ' whole trimmed text equals an entry in the list. The length check keeps empty text from
        ' matching the empty filler slots.
        If _matchRegex.Match(contentTest).Length > 0 Or (contentTest.Length > 0 AndAlso _CodeLookup.Contains(contentTest)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function Process(ByVal content As String) As String
        ' Text that is neither a named entity nor holds a numeric reference skips this block and
        ' comes back unchanged.
        If (IsValidCharacterCode(content)) Then
            Dim code As String
            Dim value As Integer = -1
            code = content.Trim
            ' Trimmed text equal to a named entry yields that entry's index as the code, so
            ' "&amp;" gives 38 from the table above. Any other text gives -1.
            value = _CodeLookup.IndexOf(code)
            If value = -1 Then
                ' Narrows code to the matched reference alone, so that the Replace below swaps
                ' only that part of the content.
                code = _matchRegex.Match(code).Value
                Try
                    ' The code is parsed from group 1, so "&#65;" gives 65. If parsing fails,
                    ' value stays -1 and Convert.ToChar throws an OverflowException. Codes
                    ' above 65535 also throw there.
                    value = CType(Double.Parse(_matchRegex.Match(code).Groups(1).ToString()), Integer)
                Catch ex As Exception
                    'no need to do anything do we ECHO a message i think not.
                End Try
            End If

            ' The found reference becomes one character, while the rest of the text is kept, so "
            ' &#65;  " becomes "  A  ".
            Return content.Replace(code, Convert.ToChar(value))

        End If
        ' Reached only when IsValidCharacterCode returns False.
        Return content
    End Function
End Class
