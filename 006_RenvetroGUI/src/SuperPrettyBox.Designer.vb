<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SuperPrettyBox
    Inherits PrettyBox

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
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LabelCaption = New System.Windows.Forms.Label()
        Me.Line2 = New Renvetro.GUI.Line()
        Me.LabelHeading = New System.Windows.Forms.Label()
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.LabelDescription = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(265, 34)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 13
        Me.PictureBox1.TabStop = False
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoSize = True
        Me.LabelCaption.BackColor = System.Drawing.Color.Transparent
        Me.LabelCaption.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(77, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(163, Byte), Integer))
        Me.LabelCaption.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelCaption.Location = New System.Drawing.Point(123, 31)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(136, 19)
        Me.LabelCaption.TabIndex = 11
        Me.LabelCaption.Text = "The Plan Review"
        '
        'Line2
        '
        Me.Line2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Line2.BackColor = System.Drawing.Color.Transparent
        Me.Line2.Color = System.Drawing.Color.Gray
        Me.Line2.Location = New System.Drawing.Point(99, 20)
        Me.Line2.Name = "Line2"
        Me.Line2.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.Line2.PenWidth = 1
        Me.Line2.Size = New System.Drawing.Size(1, 24)
        Me.Line2.TabIndex = 9
        Me.Line2.Text = "Line2"
        '
        'LabelHeading
        '
        Me.LabelHeading.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelHeading.AutoSize = True
        Me.LabelHeading.BackColor = System.Drawing.Color.Transparent
        Me.LabelHeading.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHeading.ForeColor = System.Drawing.Color.Black
        Me.LabelHeading.Location = New System.Drawing.Point(19, 20)
        Me.LabelHeading.Name = "LabelHeading"
        Me.LabelHeading.Size = New System.Drawing.Size(74, 24)
        Me.LabelHeading.TabIndex = 8
        Me.LabelHeading.Text = "Step 2"
        '
        'LabelTitle
        '
        Me.LabelTitle.AutoSize = True
        Me.LabelTitle.BackColor = System.Drawing.Color.Transparent
        Me.LabelTitle.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTitle.Location = New System.Drawing.Point(123, 9)
        Me.LabelTitle.Name = "LabelTitle"
        Me.LabelTitle.Size = New System.Drawing.Size(158, 22)
        Me.LabelTitle.TabIndex = 10
        Me.LabelTitle.Text = "Check Your Work"
        '
        'LabelDescription
        '
        Me.LabelDescription.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelDescription.BackColor = System.Drawing.Color.Transparent
        Me.LabelDescription.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDescription.Location = New System.Drawing.Point(20, 71)
        Me.LabelDescription.Name = "LabelDescription"
        Me.LabelDescription.Size = New System.Drawing.Size(580, 54)
        Me.LabelDescription.TabIndex = 12
        Me.LabelDescription.Text = "We'll help you check your assumptions as you work on your plan. Before you publis" & _
            "h, the Plan Review, will review your entire plan for critical errors and oversigh" & _
            "ts."
        '
        'SuperPrettyBox
        '
        Me.BorderColor = System.Drawing.Color.FromArgb(CType(CType(106, Byte), Integer), CType(CType(135, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.BottomColor = System.Drawing.Color.FromArgb(CType(CType(202, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LabelCaption)
        Me.Controls.Add(Me.Line2)
        Me.Controls.Add(Me.LabelHeading)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.LabelDescription)
        Me.Radius = 40
        Me.Size = New System.Drawing.Size(617, 138)
        Me.TabIndex = 4
        Me.TopColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.TopPortion = 0.4!
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents Line2 As Renvetro.GUI.Line
    Friend WithEvents LabelHeading As System.Windows.Forms.Label
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents LabelDescription As System.Windows.Forms.Label

End Class
