' Holds paragraph spacing settings and renders them as an inline CSS style string, giving Nothing
' when every setting is at its default.
#Region " Imports "

Imports System

#End Region

Namespace Styles

#Region " StyleSpacing "

    <CLSCompliant(True)> Public Class StyleSpacing

        Public Property SpacingBefore() As ParagraphSpacing = ParagraphSpacing.spacing0pt
        Public Property SpacingAfter() As ParagraphSpacing = ParagraphSpacing.spacing12pt
        Public Property LineSpacing() As LineSpacing = LineSpacing.SingleSpacing

        Private defaultSpacingAfter As ParagraphSpacing = ParagraphSpacing.spacing12pt

        Public Function SerializeToHTML() As String

            Dim style As String = Nothing

            ' Margins are written only when spacing before is above zero or spacing after differs
            ' from the 12pt default; both margins are then written together.
            If (Me.SpacingBefore > ParagraphSpacing.spacing0pt Or Me.SpacingAfter <> defaultSpacingAfter) Then

                style = "margin-top: " & Me.SpacingBefore & "pt; "
                style += "margin-bottom: " & Me.SpacingAfter & "pt"

            ElseIf (Me.LineSpacing <> LineSpacing.SingleSpacing) Then

                ' An empty start lets the line-height case below append its value without a
                ' leading separator.
                style = ""

            End If

            ' Example: default margins with DoubleSpacing give "LINE-HEIGHT: 200%". A nonzero
            ' SpacingBefore with OnePointFiveSpacing gives both margins followed by ";
            ' LINE-HEIGHT: 150%".
            Select Case Me.LineSpacing

                Case Styles.LineSpacing.SingleSpacing

                Case Styles.LineSpacing.DoubleSpacing
                    If (Not String.IsNullOrEmpty(style)) Then style += "; "
                    style += "LINE-HEIGHT: 200%"
                Case Styles.LineSpacing.OnePointFiveSpacing
                    If (Not String.IsNullOrEmpty(style)) Then style += "; "
                    style += "LINE-HEIGHT: 150%"

            End Select

            ' An empty result becomes Nothing, so an all-default style yields Nothing rather than
            ' an empty string.
            If (String.IsNullOrEmpty(style)) Then
                style = Nothing
            ElseIf (style.StartsWith(";")) Then
                style = style.TrimStart(New Char() {";"c, " "c})
            End If

            Return style

        End Function


    End Class

#End Region

End Namespace
