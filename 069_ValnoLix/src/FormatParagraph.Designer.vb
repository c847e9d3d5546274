Imports ValnoLix.ParagraphFormat

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormatParagraph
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.uxAlignment = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.uxLineSpacing = New System.Windows.Forms.ComboBox
        Me.uxAfterSpacing = New System.Windows.Forms.ComboBox
        Me.uxBeforeSpacing = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.uxAlignment)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(319, 69)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "General"
        '
        'uxAlignment
        '
        Me.uxAlignment.FormattingEnabled = True
        Me.uxAlignment.Location = New System.Drawing.Point(126, 28)
        Me.uxAlignment.Name = "uxAlignment"
        Me.uxAlignment.Size = New System.Drawing.Size(135, 24)
        Me.uxAlignment.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(11, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Alignment:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.uxLineSpacing)
        Me.GroupBox2.Controls.Add(Me.uxAfterSpacing)
        Me.GroupBox2.Controls.Add(Me.uxBeforeSpacing)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(12, 81)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(319, 132)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Spacing"
        '
        'uxLineSpacing
        '
        Me.uxLineSpacing.FormattingEnabled = True
        Me.uxLineSpacing.Location = New System.Drawing.Point(126, 92)
        Me.uxLineSpacing.Name = "uxLineSpacing"
        Me.uxLineSpacing.Size = New System.Drawing.Size(135, 24)
        Me.uxLineSpacing.TabIndex = 5
        '
        'uxAfterSpacing
        '
        Me.uxAfterSpacing.FormattingEnabled = True
        Me.uxAfterSpacing.Location = New System.Drawing.Point(126, 60)
        Me.uxAfterSpacing.Name = "uxAfterSpacing"
        Me.uxAfterSpacing.Size = New System.Drawing.Size(135, 24)
        Me.uxAfterSpacing.TabIndex = 4
        '
        'uxBeforeSpacing
        '
        Me.uxBeforeSpacing.FormattingEnabled = True
        Me.uxBeforeSpacing.Location = New System.Drawing.Point(126, 30)
        Me.uxBeforeSpacing.Name = "uxBeforeSpacing"
        Me.uxBeforeSpacing.Size = New System.Drawing.Size(135, 24)
        Me.uxBeforeSpacing.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(11, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(94, 17)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Line Spacing:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(11, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 17)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "After:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(11, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Before:"
        '
        'FormatParagraph2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "FormatParagraph2"
        Me.Padding = New System.Windows.Forms.Padding(12)
        Me.Size = New System.Drawing.Size(343, 225)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents uxAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents uxLineSpacing As System.Windows.Forms.ComboBox
    Friend WithEvents uxAfterSpacing As System.Windows.Forms.ComboBox
    Friend WithEvents uxBeforeSpacing As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
