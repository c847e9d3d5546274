' Paragraph-format editor control that fills four combo boxes (alignment, spacing before, spacing
' after, line spacing) from enum-based lists and writes each new selection straight back into the
' ParagraphFormat object it was given. The property setter loads the combos from that object. The
' four SelectedIndexChanged handlers copy changes back into it, but only while _paragraphFormat is
' not Nothing.
Imports System.Windows.Forms
Imports ValnoLix.ParagraphFormat
Imports Renvetro.Data.ConvertEnumForBinding

Public Class FormatParagraph

    ''' <summary>
    ''' Holds the caller's own object, so the handlers edit it in place; while it is Nothing, combo
    ''' changes are ignored.
    ''' </summary>
    Private _paragraphFormat As ParagraphFormat

    Public Property ParagraphFormat() As ParagraphFormat
        Get
            Return _paragraphFormat
        End Get
        Set(ByVal value As ParagraphFormat)
            ' Cleared first so that SelectedIndexChanged events raised while rebinding DataSource
            ' and setting SelectedValue below find Nothing and do not write half-loaded values
            ' into either the old or new object.
            _paragraphFormat = Nothing
            ' When given Nothing, the combos keep their previous lists and selections but stay
            ' detached from any object.
            If value IsNot Nothing Then
                With uxAlignment
                    .DisplayMember = "DisplayText"
                    .ValueMember = "Value"
                    ' DisplayText is what the user sees and Value is what SelectedValue returns;
                    ' setting SelectedValue after DataSource selects the item whose Value matches
                    ' the object's current setting.
                    .DataSource = CreateList(New ParagraphFormat.ParaAlignment, My.Resources.FormatParagraphResource.ResourceManager)
                    .SelectedValue = value.Align
                End With
                With uxBeforeSpacing
                    .DisplayMember = "DisplayText"
                    .ValueMember = "Value"
                    .DataSource = CreateList(New ParagraphFormat.ParaSpacing, My.Resources.FormatParagraphResource.ResourceManager)
                    .SelectedValue = value.SpacingBefore
                End With
                With uxAfterSpacing
                    .DisplayMember = "DisplayText"
                    .ValueMember = "Value"
                    .DataSource = CreateList(New ParagraphFormat.ParaSpacing, My.Resources.FormatParagraphResource.ResourceManager)
                    .SelectedValue = value.SpacingAfter
                End With
                With uxLineSpacing
                    .DisplayMember = "DisplayText"
                    .ValueMember = "Value"
                    .DataSource = CreateList(New ParagraphFormat.ParaLineSpacing, My.Resources.FormatParagraphResource.ResourceManager)
                    .SelectedValue = value.LineSpacing
                End With
            End If

            ' Assigned only after every combo is loaded, which turns the handlers back on.
            _paragraphFormat = value
        End Set
    End Property

    Private Sub uxAlignment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxAlignment.SelectedIndexChanged
        If ParagraphFormat IsNot Nothing Then
            ' Converts the bound Value to Integer before assigning it; from here on, every pick
            ' the user makes changes the object at once.
            ParagraphFormat.Align = CInt(uxAlignment.SelectedValue)
        End If
    End Sub

    Private Sub uxBeforeSpacing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxBeforeSpacing.SelectedIndexChanged
        If ParagraphFormat IsNot Nothing Then
            ParagraphFormat.SpacingBefore = CInt(uxBeforeSpacing.SelectedValue)
        End If
    End Sub

    Private Sub uxAfterSpacing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxAfterSpacing.SelectedIndexChanged
        If ParagraphFormat IsNot Nothing Then
            ParagraphFormat.SpacingAfter = CInt(uxAfterSpacing.SelectedValue)
        End If
    End Sub

    Private Sub uxLineSpacing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxLineSpacing.SelectedIndexChanged
        If ParagraphFormat IsNot Nothing Then
            ParagraphFormat.LineSpacing = CInt(uxLineSpacing.SelectedValue)
        End If
    End Sub

End Class
