<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableIntro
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TableIntro))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.HtmlView1 = New Renvetro.HtmlContent.HtmlView()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(605, 134)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'HtmlView1
        '
        Me.HtmlView1.Action = Nothing
        Me.HtmlView1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HtmlView1.Html = ""
        Me.HtmlView1.Location = New System.Drawing.Point(0, 134)
        Me.HtmlView1.Margin = New System.Windows.Forms.Padding(0)
        Me.HtmlView1.Name = "HtmlView1"
        Me.HtmlView1.Size = New System.Drawing.Size(605, 0)
        Me.HtmlView1.TabIndex = 1
        '
        'TableIntro
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(147, 350)
        Me.Controls.Add(Me.HtmlView1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "TableIntro"
        Me.Size = New System.Drawing.Size(605, 421)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents HtmlView1 As Renvetro.HtmlContent.HtmlView

End Class
