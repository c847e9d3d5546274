<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChartType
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
        Me.ux2D = New System.Windows.Forms.RadioButton()
        Me.ux3D = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ux2D
        '
        Me.ux2D.AutoSize = True
        Me.ux2D.Location = New System.Drawing.Point(25, 30)
        Me.ux2D.Name = "ux2D"
        Me.ux2D.Size = New System.Drawing.Size(47, 21)
        Me.ux2D.TabIndex = 0
        Me.ux2D.TabStop = True
        Me.ux2D.Text = "2D"
        Me.ux2D.UseVisualStyleBackColor = True
        '
        'ux3D
        '
        Me.ux3D.AutoSize = True
        Me.ux3D.Location = New System.Drawing.Point(96, 30)
        Me.ux3D.Name = "ux3D"
        Me.ux3D.Size = New System.Drawing.Size(47, 21)
        Me.ux3D.TabIndex = 1
        Me.ux3D.TabStop = True
        Me.ux3D.Text = "3D"
        Me.ux3D.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 17)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Chart Type:"
        '
        'ChartType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ux3D)
        Me.Controls.Add(Me.ux2D)
        Me.Name = "ChartType"
        Me.Size = New System.Drawing.Size(287, 119)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ux2D As System.Windows.Forms.RadioButton
    Friend WithEvents ux3D As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
