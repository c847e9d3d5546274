''' <summary>
''' Modal editor for a notes object: the caller assigns Notes before showing it, and the buttons set
''' the result the caller checks.
''' </summary>
Public Class NotesDialog
    Public Notes As TextImagesEmbedded

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub NotesDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Binding waits for Shown, so Notes assigned after construction is in place; when it is
        ' Nothing the editor is not bound.
        If Not Notes Is Nothing Then
            Me.NotesEditor1.Notes = Notes
        End If
    End Sub
End Class
