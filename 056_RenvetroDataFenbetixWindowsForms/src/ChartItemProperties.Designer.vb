<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChartItemProperties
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
        Me.uxChartOptions = New System.Windows.Forms.Button
        Me.uxChartColors = New System.Windows.Forms.ComboBox
        Me.uxChartColorsLabel = New System.Windows.Forms.Label
        Me.PlanItemProperties1 = New Renvetro.Data.Fenbetix.Windows.Forms.PlanItemProperties
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.uxChartOptions)
        Me.GroupBox1.Controls.Add(Me.uxChartColors)
        Me.GroupBox1.Controls.Add(Me.uxChartColorsLabel)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 74)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(532, 87)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Attributes"
        '
        'uxChartOptions
        '
        Me.uxChartOptions.Location = New System.Drawing.Point(274, 47)
        Me.uxChartOptions.Name = "uxChartOptions"
        Me.uxChartOptions.Size = New System.Drawing.Size(158, 29)
        Me.uxChartOptions.TabIndex = 2
        Me.uxChartOptions.Text = "Chart Options..."
        Me.uxChartOptions.UseVisualStyleBackColor = True
        '
        'uxChartColors
        '
        Me.uxChartColors.FormattingEnabled = True
        Me.uxChartColors.Location = New System.Drawing.Point(44, 47)
        Me.uxChartColors.Name = "uxChartColors"
        Me.uxChartColors.Size = New System.Drawing.Size(205, 24)
        Me.uxChartColors.TabIndex = 1
        '
        'uxChartColorsLabel
        '
        Me.uxChartColorsLabel.AutoSize = True
        Me.uxChartColorsLabel.Location = New System.Drawing.Point(41, 27)
        Me.uxChartColorsLabel.Name = "uxChartColorsLabel"
        Me.uxChartColorsLabel.Size = New System.Drawing.Size(208, 17)
        Me.uxChartColorsLabel.TabIndex = 0
        Me.uxChartColorsLabel.Text = "Chart Colors used for this chart:"
        '
        'PlanItemProperties1
        '
        Me.PlanItemProperties1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PlanItemProperties1.Item = Nothing
        Me.PlanItemProperties1.Location = New System.Drawing.Point(0, 0)
        Me.PlanItemProperties1.Name = "PlanItemProperties1"
        Me.PlanItemProperties1.Size = New System.Drawing.Size(532, 74)
        Me.PlanItemProperties1.TabIndex = 1
        '
        'ChartItemProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PlanItemProperties1)
        Me.Name = "ChartItemProperties"
        Me.Size = New System.Drawing.Size(532, 161)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PlanItemProperties1 As Renvetro.Data.Fenbetix.Windows.Forms.PlanItemProperties
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents uxChartOptions As System.Windows.Forms.Button
    Friend WithEvents uxChartColors As System.Windows.Forms.ComboBox
    Friend WithEvents uxChartColorsLabel As System.Windows.Forms.Label

End Class
