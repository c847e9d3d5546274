<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateWindow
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
    Me.ButtonCheck = New System.Windows.Forms.Button
    Me.Label1 = New System.Windows.Forms.Label
    Me.Label2 = New System.Windows.Forms.Label
    Me.LabelVersion = New System.Windows.Forms.Label
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.LabelModemTime = New System.Windows.Forms.Label
    Me.ButtonDownload = New System.Windows.Forms.Button
    Me.LabelBroadbandTime = New System.Windows.Forms.Label
    Me.Label5 = New System.Windows.Forms.Label
    Me.Label4 = New System.Windows.Forms.Label
    Me.LabelSize = New System.Windows.Forms.Label
    Me.LabelServerVersion = New System.Windows.Forms.Label
    Me.Label7 = New System.Windows.Forms.Label
    Me.ButtonClose = New System.Windows.Forms.Button
    Me.CheckBoxCdi = New System.Windows.Forms.CheckBox
    Me.CheckBoxUpdate = New System.Windows.Forms.CheckBox
    Me.GroupBox1.SuspendLayout()
    Me.SuspendLayout()
    '
    'ButtonCheck
    '
    Me.ButtonCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ButtonCheck.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ButtonCheck.Location = New System.Drawing.Point(261, 82)
    Me.ButtonCheck.Name = "ButtonCheck"
    Me.ButtonCheck.Size = New System.Drawing.Size(125, 23)
    Me.ButtonCheck.TabIndex = 1
    Me.ButtonCheck.Text = "Check For Updates"
    Me.ButtonCheck.UseVisualStyleBackColor = True
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(12, 9)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(383, 13)
    Me.Label1.TabIndex = 2
    Me.Label1.Text = "Get new features and bug fixes for free by checking for updates to the software."
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(12, 88)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(70, 13)
    Me.Label2.TabIndex = 3
    Me.Label2.Text = "Your Version:"
    '
    'LabelVersion
    '
    Me.LabelVersion.AutoSize = True
    Me.LabelVersion.Location = New System.Drawing.Point(88, 88)
    Me.LabelVersion.Name = "LabelVersion"
    Me.LabelVersion.Size = New System.Drawing.Size(55, 13)
    Me.LabelVersion.TabIndex = 4
    Me.LabelVersion.Text = "1.00.0000"
    '
    'GroupBox1
    '
    Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox1.Controls.Add(Me.LabelModemTime)
    Me.GroupBox1.Controls.Add(Me.ButtonDownload)
    Me.GroupBox1.Controls.Add(Me.LabelBroadbandTime)
    Me.GroupBox1.Controls.Add(Me.Label5)
    Me.GroupBox1.Controls.Add(Me.Label4)
    Me.GroupBox1.Controls.Add(Me.LabelSize)
    Me.GroupBox1.Controls.Add(Me.LabelServerVersion)
    Me.GroupBox1.Controls.Add(Me.Label7)
    Me.GroupBox1.Location = New System.Drawing.Point(13, 120)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(380, 114)
    Me.GroupBox1.TabIndex = 8
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Latest Version"
    '
    'LabelModemTime
    '
    Me.LabelModemTime.AutoSize = True
    Me.LabelModemTime.Location = New System.Drawing.Point(107, 86)
    Me.LabelModemTime.Name = "LabelModemTime"
    Me.LabelModemTime.Size = New System.Drawing.Size(101, 13)
    Me.LabelModemTime.TabIndex = 13
    Me.LabelModemTime.Text = "32 minutes (modem)"
    '
    'ButtonDownload
    '
    Me.ButtonDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ButtonDownload.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ButtonDownload.Location = New System.Drawing.Point(249, 15)
    Me.ButtonDownload.Name = "ButtonDownload"
    Me.ButtonDownload.Size = New System.Drawing.Size(125, 23)
    Me.ButtonDownload.TabIndex = 12
    Me.ButtonDownload.Text = "Download and Install"
    Me.ButtonDownload.UseVisualStyleBackColor = True
    '
    'LabelBroadbandTime
    '
    Me.LabelBroadbandTime.AutoSize = True
    Me.LabelBroadbandTime.Location = New System.Drawing.Point(107, 65)
    Me.LabelBroadbandTime.Name = "LabelBroadbandTime"
    Me.LabelBroadbandTime.Size = New System.Drawing.Size(112, 13)
    Me.LabelBroadbandTime.TabIndex = 11
    Me.LabelBroadbandTime.Text = "4 minutes (broadband)"
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(6, 65)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(80, 13)
    Me.Label5.TabIndex = 10
    Me.Label5.Text = "Download time:"
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(6, 42)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(30, 13)
    Me.Label4.TabIndex = 9
    Me.Label4.Text = "Size:"
    '
    'LabelSize
    '
    Me.LabelSize.AutoSize = True
    Me.LabelSize.Location = New System.Drawing.Point(107, 42)
    Me.LabelSize.Name = "LabelSize"
    Me.LabelSize.Size = New System.Drawing.Size(38, 13)
    Me.LabelSize.TabIndex = 8
    Me.LabelSize.Text = "22 MB"
    '
    'LabelServerVersion
    '
    Me.LabelServerVersion.AutoSize = True
    Me.LabelServerVersion.Location = New System.Drawing.Point(107, 20)
    Me.LabelServerVersion.Name = "LabelServerVersion"
    Me.LabelServerVersion.Size = New System.Drawing.Size(55, 13)
    Me.LabelServerVersion.TabIndex = 5
    Me.LabelServerVersion.Text = "2.00.0000"
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Location = New System.Drawing.Point(6, 20)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(45, 13)
    Me.Label7.TabIndex = 0
    Me.Label7.Text = "Version:"
    '
    'ButtonClose
    '
    Me.ButtonClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.ButtonClose.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ButtonClose.Location = New System.Drawing.Point(261, 245)
    Me.ButtonClose.Name = "ButtonClose"
    Me.ButtonClose.Size = New System.Drawing.Size(127, 23)
    Me.ButtonClose.TabIndex = 9
    Me.ButtonClose.Text = "Close"
    Me.ButtonClose.UseVisualStyleBackColor = True
    '
    'CheckBoxCdi
    '
    Me.CheckBoxCdi.AutoSize = True
    Me.CheckBoxCdi.Location = New System.Drawing.Point(15, 54)
    Me.CheckBoxCdi.Name = "CheckBoxCdi"
    Me.CheckBoxCdi.Size = New System.Drawing.Size(273, 17)
    Me.CheckBoxCdi.TabIndex = 11
    Me.CheckBoxCdi.Text = "Upload Customer Driven Improvement Program Logs"
    Me.CheckBoxCdi.UseVisualStyleBackColor = True
    '
    'CheckBoxUpdate
    '
    Me.CheckBoxUpdate.AutoSize = True
    Me.CheckBoxUpdate.Location = New System.Drawing.Point(15, 32)
    Me.CheckBoxUpdate.Name = "CheckBoxUpdate"
    Me.CheckBoxUpdate.Size = New System.Drawing.Size(182, 17)
    Me.CheckBoxUpdate.TabIndex = 12
    Me.CheckBoxUpdate.Text = "Automatically Download Updates"
    Me.CheckBoxUpdate.UseVisualStyleBackColor = True
    '
    'UpdateWindow
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Window
    Me.CancelButton = Me.ButtonClose
    Me.ClientSize = New System.Drawing.Size(405, 282)
    Me.Controls.Add(Me.CheckBoxUpdate)
    Me.Controls.Add(Me.CheckBoxCdi)
    Me.Controls.Add(Me.ButtonClose)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.LabelVersion)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.ButtonCheck)
    Me.ForeColor = System.Drawing.SystemColors.WindowText
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "UpdateWindow"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Update"
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents ButtonCheck As System.Windows.Forms.Button
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents LabelVersion As System.Windows.Forms.Label
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents ButtonDownload As System.Windows.Forms.Button
  Friend WithEvents LabelBroadbandTime As System.Windows.Forms.Label
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents LabelSize As System.Windows.Forms.Label
  Friend WithEvents LabelServerVersion As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents ButtonClose As System.Windows.Forms.Button
  Friend WithEvents LabelModemTime As System.Windows.Forms.Label
  Friend WithEvents CheckBoxCdi As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBoxUpdate As System.Windows.Forms.CheckBox
End Class
