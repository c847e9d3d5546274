<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RawHTMLDialog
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
        Me.uxHTML = New System.Windows.Forms.TextBox
        Me.ButtonPanel = New System.Windows.Forms.FlowLayoutPanel
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'uxHTML
        '
        Me.uxHTML.Dock = System.Windows.Forms.DockStyle.Fill
        Me.uxHTML.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.uxHTML.Multiline = True
        Me.uxHTML.Name = "uxHTML"
        Me.uxHTML.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.uxHTML.WordWrap = False
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.Cancel_Button)
        Me.ButtonPanel.Controls.Add(Me.OK_Button)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.ButtonPanel.Height = 34
        Me.ButtonPanel.Name = "ButtonPanel"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Text = "Cancel"
        '
        'OK_Button
        '
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Text = "OK"
        '
        'RawHTMLDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.uxHTML)
        Me.Controls.Add(Me.ButtonPanel)
        Me.MinimizeBox = False
        Me.Name = "RawHTMLDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "HTML Source"
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents uxHTML As System.Windows.Forms.TextBox
    Friend WithEvents ButtonPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
