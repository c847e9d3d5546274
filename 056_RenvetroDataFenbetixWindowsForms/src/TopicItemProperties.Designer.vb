<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TopicItemProperties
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
        Me.uxPagebreakBeforePrinting = New System.Windows.Forms.CheckBox
        Me.PlanItemProperties1 = New Renvetro.Data.Fenbetix.Windows.Forms.PlanItemProperties
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.uxPagebreakBeforePrinting)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 74)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(465, 96)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Attributes"
        '
        'uxPagebreakBeforePrinting
        '
        Me.uxPagebreakBeforePrinting.AutoSize = True
        Me.uxPagebreakBeforePrinting.Location = New System.Drawing.Point(56, 30)
        Me.uxPagebreakBeforePrinting.Name = "uxPagebreakBeforePrinting"
        Me.uxPagebreakBeforePrinting.Size = New System.Drawing.Size(195, 21)
        Me.uxPagebreakBeforePrinting.TabIndex = 4
        Me.uxPagebreakBeforePrinting.Text = "Pagebreak before printing"
        Me.uxPagebreakBeforePrinting.UseVisualStyleBackColor = True
        '
        'PlanItemProperties1
        '
        Me.PlanItemProperties1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PlanItemProperties1.Location = New System.Drawing.Point(0, 0)
        Me.PlanItemProperties1.Name = "PlanItemProperties1"
        Me.PlanItemProperties1.Size = New System.Drawing.Size(465, 74)
        Me.PlanItemProperties1.TabIndex = 0
        '
        'TopicItemProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PlanItemProperties1)
        Me.Name = "TopicItemProperties"
        Me.Size = New System.Drawing.Size(465, 170)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PlanItemProperties1 As Renvetro.Data.Fenbetix.Windows.Forms.PlanItemProperties
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents uxPagebreakBeforePrinting As System.Windows.Forms.CheckBox

End Class
