''' <summary>
''' Dialog that shows a text label, an exclamation icon and a "don't show again" checkbox, with OK
''' and Cancel buttons. The two properties read and write the label and checkbox directly. Each
''' button sets DialogResult before closing, so a caller can check both the result and DontShowAgain
''' after the dialog returns.
''' </summary>
Public Class SuperMessageBox
    Public Property DontShowAgain() As Boolean
        Get
            Return CheckBoxIgnore.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxIgnore.Checked = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return LabelText.Text
        End Get
        Set(ByVal value As String)
            LabelText.Text = value
        End Set
    End Property

    Private Sub SuperMessageBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Font = System.Drawing.SystemFonts.IconTitleFont
        PictureBox1.Image = SystemIcons.Exclamation.ToBitmap
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
