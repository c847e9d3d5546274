Partial Class Home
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Home))
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.HtmlView1 = New Renvetro.HtmlContent.HtmlView()
        Me.InfoContainer = New System.Windows.Forms.SplitContainer()
        Me.HelpResourcesBar = New Renvetro.GUI.GradientBox()
        Me.Line6 = New Renvetro.GUI.Line()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.LabelHelpResources = New System.Windows.Forms.Label()
        Me.HelpResourcesPanel = New Renvetro.Core.Windows.StretchFlowPanel()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.InfoContainer.SuspendLayout()
        Me.HelpResourcesBar.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoScroll = True
        Me.FlowLayoutPanel1.Controls.Add(Me.HtmlView1)
        Me.FlowLayoutPanel1.Controls.Add(Me.InfoContainer)
        Me.FlowLayoutPanel1.Controls.Add(Me.HelpResourcesBar)
        Me.FlowLayoutPanel1.Controls.Add(Me.HelpResourcesPanel)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(761, 603)
        Me.FlowLayoutPanel1.TabIndex = 0
        Me.FlowLayoutPanel1.WrapContents = False
        '
        'HtmlView1
        '
        Me.HtmlView1.Action = Nothing
        Me.HtmlView1.Html = ""
        Me.HtmlView1.Location = New System.Drawing.Point(3, 3)
        Me.HtmlView1.Margin = New System.Windows.Forms.Padding(3)
        Me.HtmlView1.Name = "HtmlView1"
        Me.HtmlView1.Size = New System.Drawing.Size(596, 181)
        Me.HtmlView1.TabIndex = 18
        '
        'InfoContainer
        '
        Me.InfoContainer.IsSplitterFixed = True
        Me.InfoContainer.Location = New System.Drawing.Point(3, 190)
        Me.InfoContainer.Name = "InfoContainer"
        Me.InfoContainer.Size = New System.Drawing.Size(596, 255)
        Me.InfoContainer.SplitterDistance = 295
        Me.InfoContainer.TabIndex = 16
        '
        'HelpResourcesBar
        '
        Me.HelpResourcesBar.Color1 = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.HelpResourcesBar.Color2 = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.HelpResourcesBar.Controls.Add(Me.Line6)
        Me.HelpResourcesBar.Controls.Add(Me.PictureBox2)
        Me.HelpResourcesBar.Controls.Add(Me.LabelHelpResources)
        Me.HelpResourcesBar.Location = New System.Drawing.Point(3, 451)
        Me.HelpResourcesBar.Mode = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.HelpResourcesBar.Name = "HelpResourcesBar"
        Me.HelpResourcesBar.Size = New System.Drawing.Size(596, 29)
        Me.HelpResourcesBar.TabIndex = 13
        '
        'Line6
        '
        Me.Line6.Color = System.Drawing.Color.Gray
        Me.Line6.Location = New System.Drawing.Point(0, 28)
        Me.Line6.Name = "Line6"
        Me.Line6.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.Line6.PenWidth = 1
        Me.Line6.Size = New System.Drawing.Size(617, 1)
        Me.Line6.TabIndex = 6
        Me.Line6.Text = "Line6"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(9, 7)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 21
        Me.PictureBox2.TabStop = False
        '
        'LabelHelpResources
        '
        Me.LabelHelpResources.AutoSize = True
        Me.LabelHelpResources.BackColor = System.Drawing.Color.Transparent
        Me.LabelHelpResources.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHelpResources.ForeColor = System.Drawing.Color.FromArgb(CType(CType(87, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.LabelHelpResources.Location = New System.Drawing.Point(33, 7)
        Me.LabelHelpResources.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelHelpResources.Name = "LabelHelpResources"
        Me.LabelHelpResources.Size = New System.Drawing.Size(108, 16)
        Me.LabelHelpResources.TabIndex = 20
        Me.LabelHelpResources.Text = "Help Resources"
        '
        'HelpResourcesPanel
        '
        Me.HelpResourcesPanel.Location = New System.Drawing.Point(3, 486)
        Me.HelpResourcesPanel.Name = "HelpResourcesPanel"
        Me.HelpResourcesPanel.PadEnds = False
        Me.HelpResourcesPanel.Size = New System.Drawing.Size(596, 100)
        Me.HelpResourcesPanel.SplitDifferenceAtEnds = True
        Me.HelpResourcesPanel.TabIndex = 14
        Me.HelpResourcesPanel.VerticalAlignment = System.Windows.Forms.VisualStyles.VerticalAlignment.Top
        '
        'Home
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Name = "Home"
        Me.Size = New System.Drawing.Size(761, 603)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.InfoContainer.ResumeLayout(False)
        Me.HelpResourcesBar.ResumeLayout(False)
        Me.HelpResourcesBar.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents InfoContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents HelpResourcesBar As Renvetro.GUI.GradientBox
    Friend WithEvents Line6 As Renvetro.GUI.Line
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelHelpResources As System.Windows.Forms.Label
    Friend WithEvents HelpResourcesPanel As StretchFlowPanel
    Friend WithEvents HtmlView1 As Renvetro.HtmlContent.HtmlView

End Class
