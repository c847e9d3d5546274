<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInsert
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
		Me.LabelTitle = New System.Windows.Forms.Label
		Me.ListBoxExistingItems = New System.Windows.Forms.ListBox
		Me.TextBoxTitle = New System.Windows.Forms.TextBox
		Me.RadioButtonExisting = New System.Windows.Forms.RadioButton
		Me.RadioButtonNew = New System.Windows.Forms.RadioButton
		Me.PictureBoxImage = New System.Windows.Forms.PictureBox
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.Line1 = New Renvetro.GUI.Line
		Me.ButtonCancel = New System.Windows.Forms.Button
		Me.ButtonOk = New System.Windows.Forms.Button
		CType(Me.PictureBoxImage, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'LabelTitle
		'
		Me.LabelTitle.AutoSize = True
		Me.LabelTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(162, Byte), Integer), CType(CType(197, Byte), Integer))
		Me.LabelTitle.Location = New System.Drawing.Point(12, 9)
		Me.LabelTitle.Name = "LabelTitle"
		Me.LabelTitle.Size = New System.Drawing.Size(221, 20)
		Me.LabelTitle.TabIndex = 16
		Me.LabelTitle.Text = "Insert an item into your outline"
		'
		'ListBoxExistingItems
		'
		Me.ListBoxExistingItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ListBoxExistingItems.Enabled = False
		Me.ListBoxExistingItems.FormattingEnabled = True
		Me.ListBoxExistingItems.Location = New System.Drawing.Point(75, 92)
		Me.ListBoxExistingItems.Name = "ListBoxExistingItems"
		Me.ListBoxExistingItems.Size = New System.Drawing.Size(250, 108)
		Me.ListBoxExistingItems.TabIndex = 15
		'
		'TextBoxTitle
		'
		Me.TextBoxTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TextBoxTitle.Enabled = False
		Me.TextBoxTitle.Location = New System.Drawing.Point(131, 45)
		Me.TextBoxTitle.Name = "TextBoxTitle"
		Me.TextBoxTitle.Size = New System.Drawing.Size(194, 20)
		Me.TextBoxTitle.TabIndex = 14
		'
		'RadioButtonExisting
		'
		Me.RadioButtonExisting.AutoSize = True
		Me.RadioButtonExisting.Location = New System.Drawing.Point(75, 69)
		Me.RadioButtonExisting.Name = "RadioButtonExisting"
		Me.RadioButtonExisting.Size = New System.Drawing.Size(61, 17)
		Me.RadioButtonExisting.TabIndex = 13
		Me.RadioButtonExisting.TabStop = True
		Me.RadioButtonExisting.Text = "Existing"
		Me.RadioButtonExisting.UseVisualStyleBackColor = True
		'
		'RadioButtonNew
		'
		Me.RadioButtonNew.AutoSize = True
		Me.RadioButtonNew.Location = New System.Drawing.Point(75, 46)
		Me.RadioButtonNew.Name = "RadioButtonNew"
		Me.RadioButtonNew.Size = New System.Drawing.Size(50, 17)
		Me.RadioButtonNew.TabIndex = 12
		Me.RadioButtonNew.Text = "New:"
		Me.RadioButtonNew.UseVisualStyleBackColor = True
		'
		'PictureBoxImage
		'
		Me.PictureBoxImage.Location = New System.Drawing.Point(12, 46)
		Me.PictureBoxImage.Name = "PictureBoxImage"
		Me.PictureBoxImage.Size = New System.Drawing.Size(48, 48)
		Me.PictureBoxImage.TabIndex = 11
		Me.PictureBoxImage.TabStop = False
		'
		'Panel1
		'
		Me.Panel1.BackColor = System.Drawing.SystemColors.Control
		Me.Panel1.Controls.Add(Me.Line1)
		Me.Panel1.Controls.Add(Me.ButtonCancel)
		Me.Panel1.Controls.Add(Me.ButtonOk)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel1.Location = New System.Drawing.Point(0, 218)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(335, 47)
		Me.Panel1.TabIndex = 17
		'
		'Line1
		'
		Me.Line1.Color = System.Drawing.SystemColors.ControlLight
		Me.Line1.Dock = System.Windows.Forms.DockStyle.Top
		Me.Line1.Location = New System.Drawing.Point(0, 0)
		Me.Line1.Name = "Line1"
		Me.Line1.Orientation = System.Windows.Forms.Orientation.Horizontal
		Me.Line1.PenWidth = 1
		Me.Line1.Size = New System.Drawing.Size(335, 1)
		Me.Line1.TabIndex = 9
		Me.Line1.Text = "Line1"
		'
		'ButtonCancel
		'
		Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.ButtonCancel.Location = New System.Drawing.Point(248, 12)
		Me.ButtonCancel.Name = "ButtonCancel"
		Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
		Me.ButtonCancel.TabIndex = 8
		Me.ButtonCancel.Text = "Cancel"
		Me.ButtonCancel.UseVisualStyleBackColor = True
		'
		'ButtonOk
		'
		Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ButtonOk.Location = New System.Drawing.Point(167, 12)
		Me.ButtonOk.Name = "ButtonOk"
		Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
		Me.ButtonOk.TabIndex = 7
		Me.ButtonOk.Text = "Insert"
		Me.ButtonOk.UseVisualStyleBackColor = True
		'
		'FormInsert
		'
		Me.AcceptButton = Me.ButtonOk
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.CancelButton = Me.ButtonCancel
		Me.ClientSize = New System.Drawing.Size(335, 265)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.LabelTitle)
		Me.Controls.Add(Me.ListBoxExistingItems)
		Me.Controls.Add(Me.TextBoxTitle)
		Me.Controls.Add(Me.RadioButtonExisting)
		Me.Controls.Add(Me.RadioButtonNew)
		Me.Controls.Add(Me.PictureBoxImage)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FormInsert"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Insert"
		CType(Me.PictureBoxImage, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents LabelTitle As System.Windows.Forms.Label
	Friend WithEvents ListBoxExistingItems As System.Windows.Forms.ListBox
	Friend WithEvents TextBoxTitle As System.Windows.Forms.TextBox
	Friend WithEvents RadioButtonExisting As System.Windows.Forms.RadioButton
	Friend WithEvents RadioButtonNew As System.Windows.Forms.RadioButton
	Friend WithEvents PictureBoxImage As System.Windows.Forms.PictureBox
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents ButtonCancel As System.Windows.Forms.Button
	Friend WithEvents ButtonOk As System.Windows.Forms.Button
	Friend WithEvents Line1 As Renvetro.GUI.Line

End Class
