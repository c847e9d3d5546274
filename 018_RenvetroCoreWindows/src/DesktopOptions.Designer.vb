<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DesktopOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LabelFont = New System.Windows.Forms.Label
        Me.ButtonFont = New System.Windows.Forms.Button
        Me.CheckBoxUseMru = New System.Windows.Forms.CheckBox
        Me.LabelHeader = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.Line1 = New Renvetro.GUI.Line
        Me.CheckBoxAcrobat = New System.Windows.Forms.CheckBox
        Me.LabelMinutes = New System.Windows.Forms.Label
        Me.TextBoxAutoBackup = New System.Windows.Forms.NumericUpDown
        Me.CheckBoxAutoBackup = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.TextBoxAutoBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FontDialog1
        '
        Me.FontDialog1.FontMustExist = True
        Me.FontDialog1.ShowEffects = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.LabelFont)
        Me.GroupBox1.Controls.Add(Me.ButtonFont)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 116)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(435, 80)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Desktop Font"
        Me.GroupBox1.Visible = False
        '
        'LabelFont
        '
        Me.LabelFont.AutoSize = True
        Me.LabelFont.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelFont.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFont.Location = New System.Drawing.Point(6, 18)
        Me.LabelFont.MaximumSize = New System.Drawing.Size(304, 2)
        Me.LabelFont.MinimumSize = New System.Drawing.Size(304, 2)
        Me.LabelFont.Name = "LabelFont"
        Me.LabelFont.Padding = New System.Windows.Forms.Padding(3)
        Me.LabelFont.Size = New System.Drawing.Size(304, 2)
        Me.LabelFont.TabIndex = 4
        Me.LabelFont.Text = "Verdana, Normal, 9.75pt"
        '
        'ButtonFont
        '
        Me.ButtonFont.Location = New System.Drawing.Point(330, 18)
        Me.ButtonFont.Name = "ButtonFont"
        Me.ButtonFont.Size = New System.Drawing.Size(99, 23)
        Me.ButtonFont.TabIndex = 3
        Me.ButtonFont.Text = "&Modify Font..."
        Me.ButtonFont.UseVisualStyleBackColor = True
        '
        'CheckBoxUseMru
        '
        Me.CheckBoxUseMru.AutoSize = True
        Me.CheckBoxUseMru.Location = New System.Drawing.Point(12, 63)
        Me.CheckBoxUseMru.Name = "CheckBoxUseMru"
        Me.CheckBoxUseMru.Size = New System.Drawing.Size(164, 17)
        Me.CheckBoxUseMru.TabIndex = 9
        Me.CheckBoxUseMru.Text = "Remember recently used files"
        Me.CheckBoxUseMru.UseVisualStyleBackColor = True
        '
        'LabelHeader
        '
        Me.LabelHeader.AutoSize = True
        Me.LabelHeader.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHeader.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.LabelHeader.Location = New System.Drawing.Point(9, 9)
        Me.LabelHeader.Name = "LabelHeader"
        Me.LabelHeader.Size = New System.Drawing.Size(235, 21)
        Me.LabelHeader.TabIndex = 11
        Me.LabelHeader.Text = "Control general desktop settings"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        Me.Panel1.Controls.Add(Me.ButtonOk)
        Me.Panel1.Controls.Add(Me.Line1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 116)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(459, 47)
        Me.Panel1.TabIndex = 18
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(372, 12)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 16
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.Location = New System.Drawing.Point(291, 12)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.TabIndex = 17
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'Line1
        '
        Me.Line1.Color = System.Drawing.SystemColors.ControlLight
        Me.Line1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Line1.Location = New System.Drawing.Point(0, 0)
        Me.Line1.Name = "Line1"
        Me.Line1.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.Line1.PenWidth = 1
        Me.Line1.Size = New System.Drawing.Size(459, 1)
        Me.Line1.TabIndex = 9
        Me.Line1.Text = "Line1"
        '
        'CheckBoxAcrobat
        '
        Me.CheckBoxAcrobat.AutoSize = True
        Me.CheckBoxAcrobat.Location = New System.Drawing.Point(12, 86)
        Me.CheckBoxAcrobat.Name = "CheckBoxAcrobat"
        Me.CheckBoxAcrobat.Size = New System.Drawing.Size(380, 17)
        Me.CheckBoxAcrobat.TabIndex = 19
        Me.CheckBoxAcrobat.Text = "Warn when using a feature that requires Adobe® Reader if it is not installed"
        Me.CheckBoxAcrobat.UseVisualStyleBackColor = True
        '
        'LabelMinutes
        '
        Me.LabelMinutes.AutoSize = True
        Me.LabelMinutes.Location = New System.Drawing.Point(233, 41)
        Me.LabelMinutes.Name = "LabelMinutes"
        Me.LabelMinutes.Size = New System.Drawing.Size(43, 13)
        Me.LabelMinutes.TabIndex = 4
        Me.LabelMinutes.Text = "minutes"
        '
        'TextBoxAutoBackup
        '
        Me.TextBoxAutoBackup.AutoSize = True
        Me.TextBoxAutoBackup.Location = New System.Drawing.Point(186, 39)
        Me.TextBoxAutoBackup.Name = "TextBoxAutoBackup"
        Me.TextBoxAutoBackup.Size = New System.Drawing.Size(41, 20)
        Me.TextBoxAutoBackup.TabIndex = 10
        '
        'CheckBoxAutoBackup
        '
        Me.CheckBoxAutoBackup.AutoSize = True
        Me.CheckBoxAutoBackup.Location = New System.Drawing.Point(12, 40)
        Me.CheckBoxAutoBackup.Name = "CheckBoxAutoBackup"
        Me.CheckBoxAutoBackup.Size = New System.Drawing.Size(159, 17)
        Me.CheckBoxAutoBackup.TabIndex = 2
        Me.CheckBoxAutoBackup.Text = "Automatically backup every:"
        Me.CheckBoxAutoBackup.UseVisualStyleBackColor = True
        '
        'DesktopOptions
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(459, 163)
        Me.Controls.Add(Me.CheckBoxAcrobat)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LabelHeader)
        Me.Controls.Add(Me.TextBoxAutoBackup)
        Me.Controls.Add(Me.CheckBoxUseMru)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.LabelMinutes)
        Me.Controls.Add(Me.CheckBoxAutoBackup)
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DesktopOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Desktop Options"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.TextBoxAutoBackup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelFont As System.Windows.Forms.Label
    Friend WithEvents ButtonFont As System.Windows.Forms.Button
    Friend WithEvents CheckBoxUseMru As System.Windows.Forms.CheckBox
    Friend WithEvents LabelHeader As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents Line1 As Renvetro.GUI.Line
    Friend WithEvents CheckBoxAcrobat As System.Windows.Forms.CheckBox
    Friend WithEvents LabelMinutes As System.Windows.Forms.Label
    Friend WithEvents TextBoxAutoBackup As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxAutoBackup As System.Windows.Forms.CheckBox
End Class
