<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressiveDisclosure
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ProgressiveDisclosureButton = New Renvetro.GUI.ProgressiveDisclosureButton
        Me.Label = New Renvetro.GUI.ArrowedLink
        Me.SuspendLayout()
        '
        'ProgressiveDisclosureButton
        '
        Me.ProgressiveDisclosureButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.ProgressiveDisclosureButton.Expanded = False
        Me.ProgressiveDisclosureButton.Location = New System.Drawing.Point(0, 0)
        Me.ProgressiveDisclosureButton.Margin = New System.Windows.Forms.Padding(0)
        Me.ProgressiveDisclosureButton.MinimumSize = New System.Drawing.Size(16, 16)
        Me.ProgressiveDisclosureButton.Name = "ProgressiveDisclosureButton"
        Me.ProgressiveDisclosureButton.Size = New System.Drawing.Size(16, 150)
        Me.ProgressiveDisclosureButton.TabIndex = 0
        Me.ProgressiveDisclosureButton.Text = "ProgressiveDisclosureButton1"
        '
        'Label
        '
        Me.Label.ActiveLinkColor = System.Drawing.SystemColors.ControlText
        Me.Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.Label.LinkColor = System.Drawing.SystemColors.ControlText
        Me.Label.Location = New System.Drawing.Point(16, 0)
        Me.Label.Margin = New System.Windows.Forms.Padding(0)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(134, 150)
        Me.Label.TabIndex = 2
        Me.Label.TabStop = True
        Me.Label.Text = "Show"
        Me.Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label.VisitedLinkColor = System.Drawing.SystemColors.ControlText
        '
        'ProgressiveDisclosure
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.ProgressiveDisclosureButton)
        Me.Name = "ProgressiveDisclosure"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProgressiveDisclosureButton As ProgressiveDisclosureButton
    Friend WithEvents Label As ArrowedLink

End Class
