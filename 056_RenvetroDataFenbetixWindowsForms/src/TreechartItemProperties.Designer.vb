<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreechartItemProperties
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
        Me.PlanItemProperties1 = New Renvetro.Data.Fenbetix.Windows.Forms.PlanItemProperties()
        Me.SuspendLayout()
        '
        'PlanItemProperties1
        '
        Me.PlanItemProperties1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PlanItemProperties1.Location = New System.Drawing.Point(0, 0)
        Me.PlanItemProperties1.Name = "PlanItemProperties1"
        Me.PlanItemProperties1.Size = New System.Drawing.Size(464, 74)
        Me.PlanItemProperties1.TabIndex = 1
        '
        'TreechartItemProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PlanItemProperties1)
        Me.Name = "TreechartItemProperties"
        Me.Size = New System.Drawing.Size(464, 76)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PlanItemProperties1 As Renvetro.Data.Fenbetix.Windows.Forms.PlanItemProperties

End Class
