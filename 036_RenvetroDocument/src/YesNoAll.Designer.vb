<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class YesNoAll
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
		Me.Label1 = New System.Windows.Forms.Label
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.NoAllB = New System.Windows.Forms.Button
		Me.NoB = New System.Windows.Forms.Button
		Me.YesAllB = New System.Windows.Forms.Button
		Me.YesB = New System.Windows.Forms.Button
		Me.PictureBox1 = New System.Windows.Forms.PictureBox
		Me.Panel1.SuspendLayout()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(52, 13)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(362, 56)
		Me.Label1.TabIndex = 8
		'
		'Panel1
		'
		Me.Panel1.BackColor = System.Drawing.SystemColors.Control
		Me.Panel1.Controls.Add(Me.NoAllB)
		Me.Panel1.Controls.Add(Me.NoB)
		Me.Panel1.Controls.Add(Me.YesAllB)
		Me.Panel1.Controls.Add(Me.YesB)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel1.Location = New System.Drawing.Point(0, 80)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(425, 47)
		Me.Panel1.TabIndex = 18
		'
		'NoAllB
		'
		Me.NoAllB.Location = New System.Drawing.Point(298, 12)
		Me.NoAllB.Name = "NoAllB"
		Me.NoAllB.Size = New System.Drawing.Size(75, 23)
		Me.NoAllB.TabIndex = 11
		Me.NoAllB.Text = "No to All"
		Me.NoAllB.UseVisualStyleBackColor = True
		'
		'NoB
		'
		Me.NoB.Location = New System.Drawing.Point(216, 12)
		Me.NoB.Name = "NoB"
		Me.NoB.Size = New System.Drawing.Size(75, 23)
		Me.NoB.TabIndex = 10
		Me.NoB.Text = "No"
		Me.NoB.UseVisualStyleBackColor = True
		'
		'YesAllB
		'
		Me.YesAllB.Location = New System.Drawing.Point(134, 11)
		Me.YesAllB.Name = "YesAllB"
		Me.YesAllB.Size = New System.Drawing.Size(75, 23)
		Me.YesAllB.TabIndex = 9
		Me.YesAllB.Text = "Yes to All"
		Me.YesAllB.UseVisualStyleBackColor = True
		'
		'YesB
		'
		Me.YesB.Location = New System.Drawing.Point(52, 12)
		Me.YesB.Name = "YesB"
		Me.YesB.Size = New System.Drawing.Size(75, 23)
		Me.YesB.TabIndex = 8
		Me.YesB.Text = "Yes"
		Me.YesB.UseVisualStyleBackColor = True
		'
		'PictureBox1
		'
		Me.PictureBox1.Location = New System.Drawing.Point(14, 13)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
		Me.PictureBox1.TabIndex = 19
		Me.PictureBox1.TabStop = False
		'
		'YesNoAll
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Window
		Me.ClientSize = New System.Drawing.Size(425, 127)
		Me.Controls.Add(Me.PictureBox1)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "YesNoAll"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "YesNoAll"
		Me.Panel1.ResumeLayout(False)
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents NoAllB As System.Windows.Forms.Button
	Friend WithEvents NoB As System.Windows.Forms.Button
	Friend WithEvents YesAllB As System.Windows.Forms.Button
	Friend WithEvents YesB As System.Windows.Forms.Button
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
