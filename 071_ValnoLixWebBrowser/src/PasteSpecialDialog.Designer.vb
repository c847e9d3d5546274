<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PasteSpecialDialog
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.uxFilteredText = New System.Windows.Forms.RadioButton
        Me.uxFormattedText = New System.Windows.Forms.RadioButton
        Me.uxUnformattedText = New System.Windows.Forms.RadioButton
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'uxFilteredText
        '
        Me.uxFilteredText.AutoSize = True
        Me.uxFilteredText.Checked = True
        Me.uxFilteredText.Location = New System.Drawing.Point(16, 16)
        Me.uxFilteredText.Name = "uxFilteredText"
        Me.uxFilteredText.Text = "Filtered text"
        '
        'uxFormattedText
        '
        Me.uxFormattedText.AutoSize = True
        Me.uxFormattedText.Location = New System.Drawing.Point(16, 42)
        Me.uxFormattedText.Name = "uxFormattedText"
        Me.uxFormattedText.Text = "Formatted text (HTML)"
        '
        'uxUnformattedText
        '
        Me.uxUnformattedText.AutoSize = True
        Me.uxUnformattedText.Location = New System.Drawing.Point(16, 68)
        Me.uxUnformattedText.Name = "uxUnformattedText"
        Me.uxUnformattedText.Text = "Unformatted text"
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(118, 104)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(199, 104)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Text = "Cancel"
        '
        'PasteSpecialDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(290, 140)
        Me.Controls.Add(Me.uxFilteredText)
        Me.Controls.Add(Me.uxFormattedText)
        Me.Controls.Add(Me.uxUnformattedText)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PasteSpecialDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Paste Special"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents uxFilteredText As System.Windows.Forms.RadioButton
    Friend WithEvents uxFormattedText As System.Windows.Forms.RadioButton
    Friend WithEvents uxUnformattedText As System.Windows.Forms.RadioButton
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
