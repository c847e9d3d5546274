''' <summary>
''' Holds one paragraph's alignment, spacing before and after, and line spacing, read from a
''' formatParagraph XML element and written out as an HTML opening P tag. Deserialize changes only
''' the fields whose nodes it finds and parses, so absent settings keep their current values.
''' Serialize writes a MARGIN of top, right and bottom values, so the before and after values land
''' in tokens 1 and 3, the positions Deserialize reads from the spacing node.
''' </summary>
Public Class ParagraphFormat

    Public Enum ParaAlignment
        Left
        Center
        Right
    End Enum
    ''' <summary>
    ''' Values are point sizes. Deserialize stores any parsed integer here, so a field can hold a
    ''' number that is not a named member, and Serialize writes it back unchanged.
    ''' </summary>
    Public Enum ParaSpacing
        spacing0pt = 0
        spacing6pt = 6
        spacing12pt = 12
        spacing18pt = 18
        spacing24pt = 24
        spacing30pt = 30
        spacing36pt = 36
        spacing42pt = 42
    End Enum

    Public Enum ParaLineSpacing
        SingleSpacing
        DoubleSpacing
        OnePointFiveSpacing
    End Enum
    Public Align As ParaAlignment
    Public SpacingAfter As ParaSpacing = ParaSpacing.spacing12pt
    Public SpacingBefore As ParaSpacing
    Public LineSpacing As ParaLineSpacing
    ''' <summary>
    ''' Serialize compares SpacingAfter against this baseline. It equals the initial SpacingAfter of
    ''' 12, so a fresh instance emits no margin, and changing only one of the two gives default
    ''' paragraphs a MARGIN style.
    ''' </summary>
    Public DefaultSpacingAfter As Long = 12

    ''' <summary>
    ''' LoadXml throws on malformed XML. A root other than formatParagraph, compared
    ''' case-sensitively, leaves every field untouched.
    ''' </summary>
    Public Sub Deserialize(ByVal serialData As String)
        Dim XmlDoc As New Xml.XmlDocument
        XmlDoc.LoadXml(serialData)

        With XmlDoc.DocumentElement
            If .Name = "formatParagraph" Then
                Dim Node As Xml.XmlElement

                Node = .SelectSingleNode("./alignment")
                If Not Node Is Nothing Then
                    ' Matching ignores case, and any other text, including empty, resets alignment
                    ' to Left.
                    Select Case LCase(Node.InnerText)
                        Case "justifyright"
                            Align = ParaAlignment.Right
                        Case "justifycenter"
                            Align = ParaAlignment.Center
                        Case Else
                            Align = ParaAlignment.Left
                    End Select
                End If

                Node = .SelectSingleNode("./spacing")
                If Not Node Is Nothing Then
                    Dim vArr, vArr2
                    Dim evM As System.Text.RegularExpressions.Match

                    ' The spacing text is split on semicolons into declarations, the first holding
                    ' the margin and the second the line height, e.g. margin: 6pt 0in 18pt;
                    ' line-height: 150%.
                    vArr = Split(Node.InnerText, ";")
                    vArr2 = Split(Trim(vArr(0)), " ")
                    ' Tokens are split on single spaces, so in margin: 6pt 0in 18pt token 1 is the
                    ' spacing before and token 3 the spacing after. Token 2 is ignored, and extra
                    ' spaces shift these positions.
                    If InStr(1, vArr2(0), "margin:", CompareMethod.Text) Then
                        ' Group 2 of the unit rule is removed from the token, then group 1 of the
                        ' decimal rule is taken as the number. If that group is empty, the field
                        ' keeps its old value.
                        evM = RegexMatchRules.UnitMatchRule.Match(vArr2(1))
                        If evM.Groups.Count >= 2 Then
                            vArr2(1) = Replace(vArr2(1), evM.Groups(2).ToString, "")
                        End If
                        evM = RegexMatchRules.DecimalValidationMatchRule.Match(vArr2(1))
                        If evM.Groups(1).ToString.Length > 0 Then
                            vArr2(1) = evM.Groups(1).ToString
                            SpacingBefore = CInt(vArr2(1))
                        End If
                        If UBound(vArr2) >= 3 Then
                            evM = RegexMatchRules.UnitMatchRule.Match(vArr2(3))
                            If evM.Groups.Count >= 2 Then
                                vArr2(3) = Replace(vArr2(3), evM.Groups(2).ToString, "")
                            End If
                            evM = RegexMatchRules.DecimalValidationMatchRule.Match(vArr2(3))
                            If evM.Groups(1).ToString.Length > 0 Then
                                vArr2(3) = evM.Groups(1).ToString
                                SpacingAfter = CInt(vArr2(3))
                            End If
                        End If
                    End If
                    ' Identify
                    If UBound(vArr) >= 1 Then
                        vArr2 = Split(Trim(vArr(1)), " ")
                        If InStr(1, vArr2(0), "line-height", CompareMethod.Text) Then
                            ' Only the exact strings 150% and 200% are recognised, and any other
                            ' value, such as 120%, falls back to single spacing.
                            Select Case vArr2(1)
                                Case "150%"
                                    LineSpacing = ParaLineSpacing.OnePointFiveSpacing
                                Case "200%"
                                    LineSpacing = ParaLineSpacing.DoubleSpacing
                                Case Else
                                    LineSpacing = ParaLineSpacing.SingleSpacing
                            End Select
                        End If
                    End If
                End If
            End If
        End With

    End Sub
    Public Function Serialize() As String
        ' Serialize directly to TinyMCE structure

        ' Serialization to HTMLBlock needs to be handled by HTML editor assembly
        Dim Retval As String
        Retval = "<P"
        ' Example: before 6, after 12, double spacing and centered gives <P style="MARGIN: 6pt 0in
        ' 12pt; LINE-HEIGHT: 200%" align="center">, while all defaults give a bare <P>.
        If SpacingBefore > 0 Or SpacingAfter <> DefaultSpacingAfter Then
            Retval = Retval & " style=" & Chr(34) & "MARGIN: "
            If SpacingBefore = ParaSpacing.spacing0pt Then
                Retval += "0in "
            Else
                Retval = Retval & SpacingBefore & "pt "
            End If
            Retval += "0in "
            Retval = Retval & SpacingAfter & "pt"
        Else
            If LineSpacing <> ParaLineSpacing.SingleSpacing Then
                ' Line height needs a margin segment ahead of it because Deserialize reads it
                ' only after the first semicolon; this margin carries the after-spacing.
                Retval = Retval & " style=" & Chr(34) & "MARGIN: 0in 0in " & SpacingAfter & "pt"
            End If
        End If
        Select Case LineSpacing
            Case ParaLineSpacing.OnePointFiveSpacing
                Retval += "; LINE-HEIGHT: 150%"
            Case ParaLineSpacing.DoubleSpacing
                Retval += "; LINE-HEIGHT: 200%"
            Case ParaLineSpacing.SingleSpacing

        End Select
        ' The quote is closed only when a branch above opened a style. A LINE-HEIGHT segment is
        ' appended only for non-single spacing, which always opens one.
        If Retval <> "<P" Then
            Retval = Retval & Chr(34)
        End If
        If Align <> ParagraphFormat.ParaAlignment.Left Then
            Dim CurStr As String
            If Align = ParaAlignment.Center Then
                CurStr = "center"
            Else
                CurStr = "right"
            End If
            Retval = Retval & " align=" & Chr(34) & CurStr & Chr(34)
        End If
        Retval = Retval & ">"
        Return Retval
    End Function

    Public Function CreateHTMLTag() As String
        Return Serialize()
    End Function

    Public Sub New()

    End Sub
End Class
