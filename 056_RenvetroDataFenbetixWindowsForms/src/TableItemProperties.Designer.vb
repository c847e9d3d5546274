<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableItemProperties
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
        Me.uxTableStyleButton = New System.Windows.Forms.Button
        Me.uxTableStyles = New System.Windows.Forms.ComboBox
        Me.uxChartColorsLabel = New System.Windows.Forms.Label
        Me.PlanItemProperties1 = New Renvetro.Data.Fenbetix.Windows.Forms.PlanItemProperties
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.uxTableStyleButton)
        Me.GroupBox1.Controls.Add(Me.uxTableStyles)
        Me.GroupBox1.Controls.Add(Me.uxChartColorsLabel)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 73)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(530, 108)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Attributes"
        '
        'uxTableStyleButton
        '
        Me.uxTableStyleButton.Location = New System.Drawing.Point(343, 46)
        Me.uxTableStyleButton.Name = "uxTableStyleButton"
        Me.uxTableStyleButton.Size = New System.Drawing.Size(181, 31)
        Me.uxTableStyleButton.TabIndex = 2
        Me.uxTableStyleButton.Text = "Section Table Styles..."
        Me.uxTableStyleButton.UseVisualStyleBackColor = True
        '
        'uxTableStyles
        '
        Me.uxTableStyles.FormattingEnabled = True
        Me.uxTableStyles.Location = New System.Drawing.Point(37, 50)
        Me.uxTableStyles.Name = "uxTableStyles"
        Me.uxTableStyles.Size = New System.Drawing.Size(289, 24)
        Me.uxTableStyles.TabIndex = 1
        '
        'uxChartColorsLabel
        '
        Me.uxChartColorsLabel.AutoSize = True
        Me.uxChartColorsLabel.Location = New System.Drawing.Point(37, 28)
        Me.uxChartColorsLabel.Name = "uxChartColorsLabel"
        Me.uxChartColorsLabel.Size = New System.Drawing.Size(251, 17)
        Me.uxChartColorsLabel.TabIndex = 0
        Me.uxChartColorsLabel.Text = "Table Style used for printing this table:"
        '
        'PlanItemProperties1
        '
        Me.PlanItemProperties1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PlanItemProperties1.Item = Nothing
        Me.PlanItemProperties1.Location = New System.Drawing.Point(0, 0)
        Me.PlanItemProperties1.Name = "PlanItemProperties1"
        Me.PlanItemProperties1.Size = New System.Drawing.Size(530, 73)
        Me.PlanItemProperties1.TabIndex = 0
        '
        'TableItemProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PlanItemProperties1)
        Me.Name = "TableItemProperties"
        Me.Size = New System.Drawing.Size(530, 181)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PlanItemProperties1 As Renvetro.Data.Fenbetix.Windows.Forms.PlanItemProperties
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents uxTableStyleButton As System.Windows.Forms.Button
    Friend WithEvents uxTableStyles As System.Windows.Forms.ComboBox
    Friend WithEvents uxChartColorsLabel As System.Windows.Forms.Label

End Class
