Namespace Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChartEditor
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
        Dim TitleDockable1 As DravoTec.WinForms.TitleDockable = New DravoTec.WinForms.TitleDockable()
        Me.Chart1 = New DravoTec.WinForms.Chart()
        Me.uxLongTitlePanel = New System.Windows.Forms.Panel()
        Me.measureText = New System.Windows.Forms.TextBox()
        Me.uxLongTitle = New System.Windows.Forms.Label()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uxLongTitlePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chart1
        '
        Me.Chart1.AllSeries.Gallery = DravoTec.WinForms.Gallery.Area
        Me.Chart1.AllSeries.Stacked = DravoTec.WinForms.Stacked.Normal
        Me.Chart1.Border = New DravoTec.WinForms.Adornments.SimpleBorder(DravoTec.WinForms.Adornments.SimpleBorderType.None, System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(138, Byte), Integer)))
        Me.Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart1.Location = New System.Drawing.Point(0, 0)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Size = New System.Drawing.Size(734, 391)
        Me.Chart1.TabIndex = 0
        TitleDockable1.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TitleDockable1.Text = "Chart Title"
        Me.Chart1.Titles.AddRange(New DravoTec.WinForms.TitleDockable() {TitleDockable1})
        Me.Chart1.View3D.Enabled = True
        '
        'uxLongTitlePanel
        '
        Me.uxLongTitlePanel.Controls.Add(Me.uxLongTitle)
        Me.uxLongTitlePanel.Controls.Add(Me.measureText)
        Me.uxLongTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.uxLongTitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.uxLongTitlePanel.Name = "uxLongTitlePanel"
        Me.uxLongTitlePanel.Padding = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.uxLongTitlePanel.Size = New System.Drawing.Size(734, 25)
        Me.uxLongTitlePanel.TabIndex = 3
        Me.uxLongTitlePanel.Visible = False
        '
        'measureText
        '
        Me.measureText.BorderStyle = Global.System.Windows.Forms.BorderStyle.None
        Me.measureText.Location = New System.Drawing.Point(449, 3)
        Me.measureText.Name = "measureText"
        Me.measureText.Size = New System.Drawing.Size(259, 15)
        Me.measureText.TabIndex = 3
        Me.measureText.Text = "Chart Title"
        Me.measureText.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.measureText.Visible = False
        '
        'uxLongTitle
        '
        Me.uxLongTitle.AutoEllipsis = True
        Me.uxLongTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.uxLongTitle.Location = New System.Drawing.Point(0, 1)
        Me.uxLongTitle.Name = "uxLongTitle"
        Me.uxLongTitle.Size = New System.Drawing.Size(734, 18)
        Me.uxLongTitle.TabIndex = 4
        Me.uxLongTitle.Text = "Label1"
        Me.uxLongTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ChartEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.uxLongTitlePanel)
        Me.Controls.Add(Me.Chart1)
        Me.Name = "ChartEditor"
        Me.Size = New System.Drawing.Size(734, 391)
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uxLongTitlePanel.ResumeLayout(False)
        Me.uxLongTitlePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Chart1 As DravoTec.WinForms.Chart
    Friend WithEvents uxLongTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents measureText As System.Windows.Forms.TextBox
    Friend WithEvents uxLongTitle As System.Windows.Forms.Label

End Class
End Namespace
