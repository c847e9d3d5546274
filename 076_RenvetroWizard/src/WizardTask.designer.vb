<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WizardTask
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WizardTask))
        Me.PictureBoxSelected = New System.Windows.Forms.PictureBox()
        Me.LinkLabel = New System.Windows.Forms.LinkLabel()
        Me.CheckBox = New System.Windows.Forms.CheckBox()
        Me.Space = New System.Windows.Forms.Control()
        CType(Me.PictureBoxSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBoxSelected
        '
        Me.PictureBoxSelected.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureBoxSelected.Image = CType(resources.GetObject("PictureBoxSelected.Image"), System.Drawing.Image)
        Me.PictureBoxSelected.Location = New System.Drawing.Point(303, 0)
        Me.PictureBoxSelected.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBoxSelected.Name = "PictureBoxSelected"
        Me.PictureBoxSelected.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.PictureBoxSelected.Size = New System.Drawing.Size(20, 18)
        Me.PictureBoxSelected.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBoxSelected.TabIndex = 5
        Me.PictureBoxSelected.TabStop = False
        '
        'LinkLabel
        '
        Me.LinkLabel.AutoEllipsis = True
        Me.LinkLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LinkLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LinkLabel.Location = New System.Drawing.Point(17, 0)
        Me.LinkLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.LinkLabel.Name = "LinkLabel"
        Me.LinkLabel.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabel.Size = New System.Drawing.Size(286, 18)
        Me.LinkLabel.TabIndex = 7
        Me.LinkLabel.TabStop = True
        Me.LinkLabel.Text = "LinkLabel1"
        Me.LinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBox
        '
        Me.CheckBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.CheckBox.Location = New System.Drawing.Point(0, 0)
        Me.CheckBox.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox.Name = "CheckBox"
        Me.CheckBox.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.CheckBox.Size = New System.Drawing.Size(17, 18)
        Me.CheckBox.TabIndex = 6
        Me.CheckBox.ThreeState = True
        Me.CheckBox.UseVisualStyleBackColor = True
        Me.CheckBox.Visible = False
        '
        'Space
        '
        Me.Space.Dock = System.Windows.Forms.DockStyle.Left
        Me.Space.Location = New System.Drawing.Point(0, 0)
        Me.Space.Name = "Space"
        Me.Space.Size = New System.Drawing.Size(0, 0)
        Me.Space.TabIndex = 0
        '
        'WizardTask
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LinkLabel)
        Me.Controls.Add(Me.CheckBox)
        Me.Controls.Add(Me.PictureBoxSelected)
        Me.Controls.Add(Me.Space)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "WizardTask"
        Me.Size = New System.Drawing.Size(323, 18)
        CType(Me.PictureBoxSelected, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBoxSelected As System.Windows.Forms.PictureBox
    Friend WithEvents LinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Space As System.Windows.Forms.Control

End Class
