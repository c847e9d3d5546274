Namespace Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TableEditor))
        Me.RenvetroFormulaBar1 = New Renvetro.Tables.SSGear.RENVETROFormulaBar
        Me.WorkbookView1 = New SpreadsheetGear.Windows.Forms.WorkbookView
        Me.SuspendLayout()
        '
        'RenvetroFormulaBar1
        '
        Me.RenvetroFormulaBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RenvetroFormulaBar1.Location = New System.Drawing.Point(0, 0)
        Me.RenvetroFormulaBar1.Name = "RenvetroFormulaBar1"
        Me.RenvetroFormulaBar1.Size = New System.Drawing.Size(660, 31)
        Me.RenvetroFormulaBar1.TabIndex = 2
        Me.RenvetroFormulaBar1.TabStop = False
        '
        'WorkbookView1
        '
        Me.WorkbookView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WorkbookView1.Location = New System.Drawing.Point(0, 31)
        Me.WorkbookView1.Name = "WorkbookView1"
        Me.WorkbookView1.Size = New System.Drawing.Size(660, 293)
        Me.WorkbookView1.TabIndex = 3
        Me.WorkbookView1.WorkbookSetState = resources.GetString("WorkbookView1.WorkbookSetState")
        '
        'TableEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.WorkbookView1)
        Me.Controls.Add(Me.RenvetroFormulaBar1)
        Me.Name = "TableEditor"
        Me.Size = New System.Drawing.Size(660, 324)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RenvetroFormulaBar1 As Renvetro.Tables.SSGear.RENVETROFormulaBar
    Friend WithEvents WorkbookView1 As SpreadsheetGear.Windows.Forms.WorkbookView

End Class
End Namespace
