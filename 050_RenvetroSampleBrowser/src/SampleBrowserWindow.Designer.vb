<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SampleBrowserWindow
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SampleBrowserWindow))
        Me.SamplesView = New Renvetro.SampleBrowser.SamplesView()
        Me.DefaultPage1 = New Renvetro.SampleBrowser.DefaultPage()
        Me.SuspendLayout()
        '
        'SamplesView
        '
        Me.SamplesView.AllowImport = False
        Me.SamplesView.DefaultPage = Me.DefaultPage1
        Me.SamplesView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SamplesView.EditionIds = New String(-1) {}
        Me.SamplesView.Location = New System.Drawing.Point(0, 0)
        Me.SamplesView.Name = "SamplesView"
        Me.SamplesView.Samples = Nothing
        Me.SamplesView.Size = New System.Drawing.Size(784, 564)
        Me.SamplesView.TabIndex = 0
        '
        'DefaultPage1
        '
        Me.DefaultPage1.BackColor = System.Drawing.Color.White
        Me.DefaultPage1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DefaultPage1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DefaultPage1.Location = New System.Drawing.Point(0, 0)
        Me.DefaultPage1.Name = "DefaultPage1"
        Me.DefaultPage1.Size = New System.Drawing.Size(487, 515)
        Me.DefaultPage1.TabIndex = 1
        '
        'SampleBrowserWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(784, 564)
        Me.Controls.Add(Me.SamplesView)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SampleBrowserWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sample Plan Browser"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SamplesView As SamplesView
    Friend WithEvents DefaultPage1 As DefaultPage
End Class
