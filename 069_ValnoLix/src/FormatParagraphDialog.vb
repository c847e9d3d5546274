' Modal dialog around a FormatParagraph control: its ParagraphFormat property passes straight
' through to that control, and the buttons only set DialogResult and close.
Imports System.Windows.Forms
Imports ValnoLix.ParagraphFormat

Public Class FormatParagraphDialog
    Public Property ParagraphFormat() As ParagraphFormat
        Get
            Return FormatParagraph1.ParagraphFormat
        End Get
        Set(ByVal value As ParagraphFormat)
            FormatParagraph1.ParagraphFormat = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Edits are already written into the object as the user makes them, so OK and Cancel
        ' differ only in the DialogResult the caller reads.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FormatParagraphDialog_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        ' Keeps the embedded control's background matching the dialog's.
        Me.FormatParagraph1.BackColor = Me.BackColor
    End Sub
End Class
