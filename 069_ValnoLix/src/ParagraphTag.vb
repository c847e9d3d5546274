''' <summary>
''' Carries the same paragraph settings as ParagraphFormat, using its enums, and converts between a
''' formatParagraph XML element and an HTML opening P tag. Deserialize parses the spacing text with
''' plain string handling instead of regex rules. Serialize yields a tag only when asked for the
''' start-tag form, and it catches any failure while building it.
''' </summary>
Public Class ParagraphTag
    Public Enum serParaTag
        sptDefault
        sptHTMLStartTag
    End Enum
    Public Align As ParagraphFormat.ParaAlignment
    Public SpacingAfter As ParagraphFormat.ParaSpacing = ParagraphFormat.ParaSpacing.spacing12pt
    Public SpacingBefore As ParagraphFormat.ParaSpacing
    Public LineSpacing As ParagraphFormat.ParaLineSpacing
    ''' <summary>
    ''' This must equal the initial SpacingAfter of 12 for default paragraphs to serialize without a
    ''' MARGIN style.
    ''' </summary>
    Public DefaultSpacingAfter As Long = 12

    ''' <summary>
    ''' The parameter is untyped, so its value reaches LoadXml late-bound. Malformed XML throws, and
    ''' a root other than formatParagraph changes nothing.
    ''' </summary>
    Public Sub Deserialize(ByVal SerialData)
        Dim XmlDoc As New Xml.XmlDocument

        XmlDoc.LoadXml(SerialData)


        With XmlDoc.DocumentElement
            If .Name = "formatParagraph" Then
                Dim Node As Xml.XmlElement

                ' Alignment
                Node = .SelectSingleNode("./alignment")
                If Not Node Is Nothing Then
                    Select Case LCase(Node.InnerText)
                        Case "justifyright"
                            Align = ParagraphFormat.ParaAlignment.Right
                        Case "justifycenter"
                            Align = ParagraphFormat.ParaAlignment.Center
                        Case Else
                            Align = ParagraphFormat.ParaAlignment.Left
                    End Select
                End If

                ' Spacing
                Node = .SelectSingleNode("./spacing")
                If Not Node Is Nothing Then
                    Dim vArr, vArr2

                    vArr = Split(Node.InnerText, ";")
                    vArr2 = Split(Trim(vArr(0)), " ")
                    ' The check matches margin without needing the colon and reads tokens 1 and 3
                    ' directly. The segment therefore needs at least four space-separated tokens
                    ' with values in pt or unitless, e.g. margin: 6pt 0in 18pt sets before to 6
                    ' and after to 18.
                    If InStr(1, vArr2(0), "margin", CompareMethod.Text) Then
                        SpacingBefore = CInt(Replace(vArr2(1), "pt", ""))
                        SpacingAfter = CInt(Replace(vArr2(3), "pt", ""))
                    End If
                    If UBound(vArr) >= 1 Then
                        vArr2 = Split(Trim(vArr(1)), " ")
                        If InStr(1, vArr2(0), "line-height", CompareMethod.Text) Then
                            ' Only exact 150% and 200% map to 1.5 and double spacing, and any
                            ' other value resets to single spacing.
                            Select Case vArr2(1)
                                Case "150%"
                                    LineSpacing = ParagraphFormat.ParaLineSpacing.OnePointFiveSpacing
                                Case "200%"
                                    LineSpacing = ParagraphFormat.ParaLineSpacing.DoubleSpacing
                                Case Else
                                    LineSpacing = ParagraphFormat.ParaLineSpacing.SingleSpacing
                            End Select
                        End If
                    End If
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' With the default sptDefault option nothing is built and an empty string is returned. Only
    ''' sptHTMLStartTag produces a tag, built the same way as ParagraphFormat.Serialize, so all
    ''' defaults give &lt;P&gt;.
    ''' </summary>
    Public Function Serialize(Optional ByVal SerializeOptions As serParaTag = 0) As String
        Dim Retval, CurStr As String

        Retval = ""
        CurStr = ""
        Try
            If SerializeOptions = serParaTag.sptHTMLStartTag Then
                Retval = "<P"
                If SpacingBefore > 0 Or SpacingAfter <> DefaultSpacingAfter Then
                    Retval = Retval & " style=" & Chr(34) & "MARGIN: "
                    If SpacingBefore = ParagraphFormat.ParaSpacing.spacing0pt Then
                        Retval += "0in "
                    Else
                        Retval = Retval & SpacingBefore & "pt "
                    End If
                    Retval += "0in "
                    Retval = Retval & SpacingAfter & "pt"
                Else
                    ' A style is opened with a zero margin carrying only the after-spacing, so the
                    ' LINE-HEIGHT segment below follows a declaration.
                    If LineSpacing <> ParagraphFormat.ParaLineSpacing.SingleSpacing Then
                        Retval = Retval & " style=" & Chr(34) & "MARGIN: 0in 0in " & SpacingAfter & "pt"
                    End If
                End If
                Select Case LineSpacing
                    Case ParagraphFormat.ParaLineSpacing.OnePointFiveSpacing
                        Retval += "; LINE-HEIGHT: 150%"
                    Case ParagraphFormat.ParaLineSpacing.DoubleSpacing
                        Retval += "; LINE-HEIGHT: 200%"
                    Case ParagraphFormat.ParaLineSpacing.SingleSpacing

                End Select
                ' The style quote is closed only if a style was opened above.
                If Retval <> "<P" Then
                    Retval = Retval & Chr(34)
                End If
                If Align <> ParagraphFormat.ParaAlignment.Left Then
                    If Align = ParagraphFormat.ParaAlignment.Center Then
                        CurStr = "center"
                    Else
                        CurStr = "right"
                    End If
                    Retval = Retval & " align=" & Chr(34) & CurStr & Chr(34)
                End If
                Retval = Retval & ">"
            End If
            Serialize = Retval
        Catch ex As Exception
            ' Any exception while building yields just <P, without the closing bracket, instead of
            ' propagating.
            Serialize = "<P"
        End Try
    End Function

    Public Sub New()

    End Sub
End Class
