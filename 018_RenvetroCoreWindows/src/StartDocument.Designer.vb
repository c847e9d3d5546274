<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartDocument
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StartDocument))
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.LabelNew = New System.Windows.Forms.Label()
        Me.LabelExisting = New System.Windows.Forms.Label()
        Me.LabelSamples = New System.Windows.Forms.Label()
        Me.PanelTemplates = New System.Windows.Forms.FlowLayoutPanel()
        Me.Line1 = New Renvetro.GUI.Line()
        Me.GradientBox1 = New Renvetro.GUI.GradientBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LabelHelpResources = New System.Windows.Forms.Label()
        Me.Line2 = New Renvetro.GUI.Line()
        Me.PanelExisting = New System.Windows.Forms.FlowLayoutPanel()
        Me.LinkMore = New System.Windows.Forms.LinkLabel()
        Me.LabelSamplesDescription = New System.Windows.Forms.Label()
        Me.LinkSamples = New System.Windows.Forms.LinkLabel()
        Me.Line3 = New Renvetro.GUI.Line()
        Me.HeaderTab = New Renvetro.Core.Windows.HeaderTab()
        Me.ProductLogo = New System.Windows.Forms.PictureBox()
        Me.HelpResourcesPanel = New Renvetro.Core.Windows.StretchFlowPanel()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GradientBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelExisting.SuspendLayout()
        Me.HeaderTab.SuspendLayout()
        CType(Me.ProductLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelNew
        '
        Me.LabelNew.AutoSize = True
        Me.LabelNew.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNew.Location = New System.Drawing.Point(13, 82)
        Me.LabelNew.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelNew.Name = "LabelNew"
        Me.LabelNew.Size = New System.Drawing.Size(106, 18)
        Me.LabelNew.TabIndex = 2
        Me.LabelNew.Text = "Create a new"
        '
        'LabelExisting
        '
        Me.LabelExisting.AutoSize = True
        Me.LabelExisting.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelExisting.Location = New System.Drawing.Point(229, 82)
        Me.LabelExisting.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelExisting.Name = "LabelExisting"
        Me.LabelExisting.Size = New System.Drawing.Size(209, 18)
        Me.LabelExisting.TabIndex = 3
        Me.LabelExisting.Text = "Open an existing document"
        '
        'LabelSamples
        '
        Me.LabelSamples.AutoSize = True
        Me.LabelSamples.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSamples.Location = New System.Drawing.Point(519, 82)
        Me.LabelSamples.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelSamples.Name = "LabelSamples"
        Me.LabelSamples.Size = New System.Drawing.Size(117, 18)
        Me.LabelSamples.TabIndex = 4
        Me.LabelSamples.Text = "Open a sample"
        '
        'PanelTemplates
        '
        Me.PanelTemplates.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.PanelTemplates.Location = New System.Drawing.Point(16, 113)
        Me.PanelTemplates.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelTemplates.Name = "PanelTemplates"
        Me.PanelTemplates.Size = New System.Drawing.Size(182, 178)
        Me.PanelTemplates.TabIndex = 8
        '
        'Line1
        '
        Me.Line1.Color = System.Drawing.Color.Silver
        Me.Line1.Location = New System.Drawing.Point(206, 82)
        Me.Line1.Margin = New System.Windows.Forms.Padding(4)
        Me.Line1.Name = "Line1"
        Me.Line1.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.Line1.PenWidth = 1
        Me.Line1.Size = New System.Drawing.Size(1, 209)
        Me.Line1.TabIndex = 16
        Me.Line1.Text = "Line1"
        '
        'GradientBox1
        '
        Me.GradientBox1.Color1 = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.GradientBox1.Color2 = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.GradientBox1.Controls.Add(Me.PictureBox1)
        Me.GradientBox1.Controls.Add(Me.LabelHelpResources)
        Me.GradientBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GradientBox1.Location = New System.Drawing.Point(0, 305)
        Me.GradientBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GradientBox1.Mode = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.GradientBox1.Name = "GradientBox1"
        Me.GradientBox1.Size = New System.Drawing.Size(744, 30)
        Me.GradientBox1.TabIndex = 14
        Me.GradientBox1.Text = "GradientBox1"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(13, 6)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 19
        Me.PictureBox1.TabStop = False
        '
        'LabelHelpResources
        '
        Me.LabelHelpResources.AutoSize = True
        Me.LabelHelpResources.BackColor = System.Drawing.Color.Transparent
        Me.LabelHelpResources.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHelpResources.ForeColor = System.Drawing.Color.FromArgb(CType(CType(87, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.LabelHelpResources.Location = New System.Drawing.Point(37, 6)
        Me.LabelHelpResources.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelHelpResources.Name = "LabelHelpResources"
        Me.LabelHelpResources.Size = New System.Drawing.Size(108, 16)
        Me.LabelHelpResources.TabIndex = 18
        Me.LabelHelpResources.Text = "Help Resources"
        '
        'Line2
        '
        Me.Line2.Color = System.Drawing.Color.Silver
        Me.Line2.Location = New System.Drawing.Point(496, 82)
        Me.Line2.Margin = New System.Windows.Forms.Padding(4)
        Me.Line2.Name = "Line2"
        Me.Line2.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.Line2.PenWidth = 1
        Me.Line2.Size = New System.Drawing.Size(1, 209)
        Me.Line2.TabIndex = 17
        Me.Line2.Text = "Line2"
        '
        'PanelExisting
        '
        Me.PanelExisting.Controls.Add(Me.LinkMore)
        Me.PanelExisting.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.PanelExisting.Location = New System.Drawing.Point(232, 113)
        Me.PanelExisting.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelExisting.Name = "PanelExisting"
        Me.PanelExisting.Size = New System.Drawing.Size(256, 178)
        Me.PanelExisting.TabIndex = 18
        '
        'LinkMore
        '
        Me.LinkMore.AutoSize = True
        Me.LinkMore.Image = CType(resources.GetObject("LinkMore.Image"), System.Drawing.Image)
        Me.LinkMore.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LinkMore.Location = New System.Drawing.Point(4, 0)
        Me.LinkMore.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkMore.Name = "LinkMore"
        Me.LinkMore.Padding = New System.Windows.Forms.Padding(24, 0, 0, 0)
        Me.LinkMore.Size = New System.Drawing.Size(72, 16)
        Me.LinkMore.TabIndex = 10
        Me.LinkMore.TabStop = True
        Me.LinkMore.Text = "More..."
        Me.LinkMore.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelSamplesDescription
        '
        Me.LabelSamplesDescription.Location = New System.Drawing.Point(519, 113)
        Me.LabelSamplesDescription.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelSamplesDescription.Name = "LabelSamplesDescription"
        Me.LabelSamplesDescription.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelSamplesDescription.Size = New System.Drawing.Size(213, 46)
        Me.LabelSamplesDescription.TabIndex = 19
        Me.LabelSamplesDescription.Text = "Over 500 sample business plans available."
        '
        'LinkSamples
        '
        Me.LinkSamples.AutoSize = True
        Me.LinkSamples.Location = New System.Drawing.Point(518, 159)
        Me.LinkSamples.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkSamples.Name = "LinkSamples"
        Me.LinkSamples.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkSamples.Size = New System.Drawing.Size(115, 16)
        Me.LinkSamples.TabIndex = 20
        Me.LinkSamples.TabStop = True
        Me.LinkSamples.Text = "Click to browse..."
        '
        'Line3
        '
        Me.Line3.Color = System.Drawing.Color.Silver
        Me.Line3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Line3.Location = New System.Drawing.Point(0, 69)
        Me.Line3.Margin = New System.Windows.Forms.Padding(4)
        Me.Line3.Name = "Line3"
        Me.Line3.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.Line3.PenWidth = 1
        Me.Line3.Size = New System.Drawing.Size(744, 1)
        Me.Line3.TabIndex = 26
        Me.Line3.Text = "Line3"
        '
        'HeaderTab
        '
        Me.HeaderTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.HeaderTab.Color1 = System.Drawing.Color.White
        Me.HeaderTab.Color2 = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.HeaderTab.Controls.Add(Me.ProductLogo)
        Me.HeaderTab.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderTab.Location = New System.Drawing.Point(0, 0)
        Me.HeaderTab.Margin = New System.Windows.Forms.Padding(4)
        Me.HeaderTab.Mode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.HeaderTab.Name = "HeaderTab"
        Me.HeaderTab.Radius = 25
        Me.HeaderTab.Size = New System.Drawing.Size(744, 69)
        Me.HeaderTab.TabHeight = 50
        Me.HeaderTab.TabIndex = 15
        Me.HeaderTab.TabWidth = 225
        '
        'ProductLogo
        '
        Me.ProductLogo.BackColor = System.Drawing.Color.Transparent
        Me.ProductLogo.Location = New System.Drawing.Point(4, 4)
        Me.ProductLogo.Margin = New System.Windows.Forms.Padding(4)
        Me.ProductLogo.Name = "ProductLogo"
        Me.ProductLogo.Size = New System.Drawing.Size(246, 59)
        Me.ProductLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.ProductLogo.TabIndex = 21
        Me.ProductLogo.TabStop = False
        '
        'HelpResourcesPanel
        '
        Me.HelpResourcesPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.HelpResourcesPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HelpResourcesPanel.Location = New System.Drawing.Point(0, 335)
        Me.HelpResourcesPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.HelpResourcesPanel.Name = "HelpResourcesPanel"
        Me.HelpResourcesPanel.PadEnds = True
        Me.HelpResourcesPanel.Size = New System.Drawing.Size(744, 58)
        Me.HelpResourcesPanel.SplitDifferenceAtEnds = True
        Me.HelpResourcesPanel.TabIndex = 25
        Me.HelpResourcesPanel.VerticalAlignment = System.Windows.Forms.VisualStyles.VerticalAlignment.Center
        '
        'StartDocument
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(744, 393)
        Me.Controls.Add(Me.Line3)
        Me.Controls.Add(Me.GradientBox1)
        Me.Controls.Add(Me.LinkSamples)
        Me.Controls.Add(Me.LabelSamplesDescription)
        Me.Controls.Add(Me.PanelExisting)
        Me.Controls.Add(Me.Line2)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.HeaderTab)
        Me.Controls.Add(Me.PanelTemplates)
        Me.Controls.Add(Me.LabelSamples)
        Me.Controls.Add(Me.LabelExisting)
        Me.Controls.Add(Me.LabelNew)
        Me.Controls.Add(Me.HelpResourcesPanel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "StartDocument"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Start a Document"
        Me.GradientBox1.ResumeLayout(False)
        Me.GradientBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelExisting.ResumeLayout(False)
        Me.PanelExisting.PerformLayout()
        Me.HeaderTab.ResumeLayout(False)
        CType(Me.ProductLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents LabelNew As System.Windows.Forms.Label
    Friend WithEvents LabelExisting As System.Windows.Forms.Label
    Friend WithEvents LabelSamples As System.Windows.Forms.Label
    Friend WithEvents PanelTemplates As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents GradientBox1 As Renvetro.GUI.GradientBox
    Friend WithEvents HeaderTab As Renvetro.Core.Windows.HeaderTab
    Friend WithEvents LabelHelpResources As System.Windows.Forms.Label
    Friend WithEvents ProductLogo As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Line1 As Renvetro.GUI.Line
    Friend WithEvents Line2 As Renvetro.GUI.Line
    Friend WithEvents PanelExisting As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LinkMore As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelSamplesDescription As System.Windows.Forms.Label
    Friend WithEvents LinkSamples As System.Windows.Forms.LinkLabel
    Friend WithEvents HelpResourcesPanel As Renvetro.Core.Windows.StretchFlowPanel
    Friend WithEvents Line3 As Renvetro.GUI.Line
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
