''' <summary>
''' Asks how the clipboard is pasted: filtered (basic formatting kept), formatted (as copied) or
''' unformatted text. UseWordCaption names the filtered choice after Word, whose copies it is for.
''' </summary>
Public Class PasteSpecialDialog

    Public UseWordCaption As Boolean = False

    Public ReadOnly Property PasteSpecialType() As PasteSpecialType
        Get
            If uxFormattedText.Checked Then Return PasteSpecialType.FormattedText
            If uxUnformattedText.Checked Then Return PasteSpecialType.UnformattedText
            Return PasteSpecialType.FilteredText
        End Get
    End Property

    Private Sub PasteSpecialDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If UseWordCaption Then
            uxFilteredText.Text = "Microsoft Word text (filtered)"
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
