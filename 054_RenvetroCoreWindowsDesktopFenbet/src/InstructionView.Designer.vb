<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InstructionView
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InstructionView))
        Me.PanelTabBoundary = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TabStrip1 = New DevComponents.DotNetBar.TabStrip
        Me.TabItemExamples = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.ExamplesPanel = New System.Windows.Forms.Panel
        Me.ExamplesHtmlView = New Renvetro.HtmlContent.HtmlContentViewIE
        Me.SamplePanel = New System.Windows.Forms.Panel
        Me.LineSampleBottom = New Renvetro.GUI.Line
        Me.SampleLink = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonPaste = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonNext = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonPrevious = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.TabItemInstructions = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.InstructionsPanel = New Renvetro.Core.Windows.Desktop.Fenbetix.EditableHtmlview
        Me.ShowToggle = New Renvetro.GUI.ProgressiveDisclosure
        Me.LineTabTop = New Renvetro.GUI.Line
        Me.LineToolstripTop = New Renvetro.GUI.Line
        Me.LineTabBottom = New Renvetro.GUI.Line
        Me.Panel1.SuspendLayout()
        Me.ExamplesPanel.SuspendLayout()
        Me.SamplePanel.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelTabBoundary
        '
        Me.PanelTabBoundary.AutoScroll = True
        Me.PanelTabBoundary.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PanelTabBoundary.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTabBoundary.Location = New System.Drawing.Point(0, 21)
        Me.PanelTabBoundary.Name = "PanelTabBoundary"
        Me.PanelTabBoundary.Size = New System.Drawing.Size(636, 3)
        Me.PanelTabBoundary.TabIndex = 13
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TabStrip1)
        Me.Panel1.Controls.Add(Me.ShowToggle)
        Me.Panel1.Controls.Add(Me.LineTabTop)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(636, 21)
        Me.Panel1.TabIndex = 15
        '
        'TabStrip1
        '
        Me.TabStrip1.AutoSelectAttachedControl = True
        Me.TabStrip1.CanReorderTabs = False
        Me.TabStrip1.CloseButtonVisible = True
        Me.TabStrip1.ColorScheme.TabBackground = System.Drawing.Color.White
        Me.TabStrip1.ColorScheme.TabBackground2 = System.Drawing.Color.White
        Me.TabStrip1.ColorScheme.TabItemBackgroundColorBlend.AddRange(New DevComponents.DotNetBar.BackgroundColorBlend() {New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(249, Byte), Integer)), 0.0!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(248, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(245, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(247, Byte), Integer)), 1.0!)})
        Me.TabStrip1.ColorScheme.TabItemHotBackgroundColorBlend.AddRange(New DevComponents.DotNetBar.BackgroundColorBlend() {New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(235, Byte), Integer)), 0.0!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(168, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(89, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(141, Byte), Integer)), 1.0!)})
        Me.TabStrip1.ColorScheme.TabItemSelectedBackground = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabStrip1.ColorScheme.TabItemSelectedBackground2 = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabStrip1.ColorScheme.TabItemSelectedBorder = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.TabStrip1.ColorScheme.TabItemSelectedBorderLight = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabStrip1.ColorScheme.TabPanelBackground2 = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabStrip1.FixedTabSize = New System.Drawing.Size(80, 0)
        Me.TabStrip1.Location = New System.Drawing.Point(407, 0)
        Me.TabStrip1.Name = "TabStrip1"
        Me.TabStrip1.SelectedTab = Me.TabItemExamples
        Me.TabStrip1.Size = New System.Drawing.Size(182, 21)
        Me.TabStrip1.Style = DevComponents.DotNetBar.eTabStripStyle.SimulatedTheme
        Me.TabStrip1.TabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Left
        Me.TabStrip1.TabIndex = 12
        Me.TabStrip1.Tabs.Add(Me.TabItemInstructions)
        Me.TabStrip1.Tabs.Add(Me.TabItemExamples)
        Me.TabStrip1.Text = "TabStrip"
        '
        'TabItemExamples
        '
        Me.TabItemExamples.AttachedControl = Me.ExamplesPanel
        Me.TabItemExamples.Name = "TabItemExamples"
        Me.TabItemExamples.Text = "Examples"
        '
        'ExamplesPanel
        '
        Me.ExamplesPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExamplesPanel.Controls.Add(Me.ExamplesHtmlView)
        Me.ExamplesPanel.Controls.Add(Me.SamplePanel)
        Me.ExamplesPanel.Controls.Add(Me.ToolStrip1)
        Me.ExamplesPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExamplesPanel.Location = New System.Drawing.Point(0, 25)
        Me.ExamplesPanel.Name = "ExamplesPanel"
        Me.ExamplesPanel.Size = New System.Drawing.Size(636, 314)
        Me.ExamplesPanel.TabIndex = 17
        '
        'ExamplesHtmlView
        '
        Me.ExamplesHtmlView.AutoScroll = True
        Me.ExamplesHtmlView.BackColor = System.Drawing.Color.White
        Me.ExamplesHtmlView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExamplesHtmlView.Intercept = True
        Me.ExamplesHtmlView.Location = New System.Drawing.Point(0, 43)
        Me.ExamplesHtmlView.Margin = New System.Windows.Forms.Padding(0)
        Me.ExamplesHtmlView.Name = "ExamplesHtmlView"
        Me.ExamplesHtmlView.Padding = New System.Windows.Forms.Padding(6, 3, 0, 0)
        Me.ExamplesHtmlView.Size = New System.Drawing.Size(636, 271)
        Me.ExamplesHtmlView.TabIndex = 0
        '
        'SamplePanel
        '
        Me.SamplePanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SamplePanel.Controls.Add(Me.LineSampleBottom)
        Me.SamplePanel.Controls.Add(Me.SampleLink)
        Me.SamplePanel.Controls.Add(Me.Label1)
        Me.SamplePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SamplePanel.Location = New System.Drawing.Point(0, 25)
        Me.SamplePanel.Name = "SamplePanel"
        Me.SamplePanel.Size = New System.Drawing.Size(636, 18)
        Me.SamplePanel.TabIndex = 21
        '
        'LineSampleBottom
        '
        Me.LineSampleBottom.BackColor = System.Drawing.Color.White
        Me.LineSampleBottom.Color = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.LineSampleBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LineSampleBottom.Location = New System.Drawing.Point(0, 17)
        Me.LineSampleBottom.Name = "LineSampleBottom"
        Me.LineSampleBottom.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LineSampleBottom.PenWidth = 1
        Me.LineSampleBottom.Size = New System.Drawing.Size(636, 1)
        Me.LineSampleBottom.TabIndex = 21
        Me.LineSampleBottom.Text = "Line2"
        '
        'SampleLink
        '
        Me.SampleLink.AutoSize = True
        Me.SampleLink.Location = New System.Drawing.Point(57, 2)
        Me.SampleLink.Name = "SampleLink"
        Me.SampleLink.Size = New System.Drawing.Size(70, 13)
        Me.SampleLink.TabIndex = 2
        Me.SampleLink.TabStop = True
        Me.SampleLink.Text = "Acme sample"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "From the"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonPaste, Me.ToolStripButtonNext, Me.ToolStripSeparator3, Me.ToolStripButtonPrevious, Me.ToolStripSeparator1, Me.ToolStripSeparator2})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(636, 25)
        Me.ToolStrip1.TabIndex = 22
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButtonPaste
        '
        Me.ToolStripButtonPaste.Image = CType(resources.GetObject("ToolStripButtonPaste.Image"), System.Drawing.Image)
        Me.ToolStripButtonPaste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPaste.Name = "ToolStripButtonPaste"
        Me.ToolStripButtonPaste.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripButtonPaste.Text = "Paste Into Topic"
        '
        'ToolStripButtonNext
        '
        Me.ToolStripButtonNext.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButtonNext.Image = CType(resources.GetObject("ToolStripButtonNext.Image"), System.Drawing.Image)
        Me.ToolStripButtonNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonNext.Name = "ToolStripButtonNext"
        Me.ToolStripButtonNext.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripButtonNext.Text = "Next Example"
        Me.ToolStripButtonNext.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonPrevious
        '
        Me.ToolStripButtonPrevious.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButtonPrevious.Image = CType(resources.GetObject("ToolStripButtonPrevious.Image"), System.Drawing.Image)
        Me.ToolStripButtonPrevious.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPrevious.Name = "ToolStripButtonPrevious"
        Me.ToolStripButtonPrevious.Size = New System.Drawing.Size(119, 22)
        Me.ToolStripButtonPrevious.Text = "Previous Example"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'TabItemInstructions
        '
        Me.TabItemInstructions.AttachedControl = Me.InstructionsPanel
        Me.TabItemInstructions.Name = "TabItemInstructions"
        Me.TabItemInstructions.Text = "Instructions"
        '
        'InstructionsPanel
        '
        Me.InstructionsPanel.BackColor = System.Drawing.SystemColors.Info
        Me.InstructionsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InstructionsPanel.ForeColor = System.Drawing.SystemColors.InfoText
        Me.InstructionsPanel.IsReadonly = False
        Me.InstructionsPanel.Location = New System.Drawing.Point(0, 25)
        Me.InstructionsPanel.Name = "InstructionsPanel"
        Me.InstructionsPanel.PopupEntries = Nothing
        Me.InstructionsPanel.Size = New System.Drawing.Size(636, 314)
        Me.InstructionsPanel.TabIndex = 18
        '
        'ShowToggle
        '
        Me.ShowToggle.CollapsedText = "Show"
        Me.ShowToggle.Dock = System.Windows.Forms.DockStyle.Right
        Me.ShowToggle.Expanded = True
        Me.ShowToggle.ExpandedText = "Hide"
        Me.ShowToggle.Location = New System.Drawing.Point(589, 0)
        Me.ShowToggle.Name = "ShowToggle"
        Me.ShowToggle.Size = New System.Drawing.Size(47, 20)
        Me.ShowToggle.TabIndex = 15
        '
        'LineTabTop
        '
        Me.LineTabTop.BackColor = System.Drawing.Color.White
        Me.LineTabTop.Color = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.LineTabTop.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LineTabTop.Location = New System.Drawing.Point(0, 20)
        Me.LineTabTop.Name = "LineTabTop"
        Me.LineTabTop.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LineTabTop.PenWidth = 1
        Me.LineTabTop.Size = New System.Drawing.Size(636, 1)
        Me.LineTabTop.TabIndex = 16
        Me.LineTabTop.Text = "Line1"
        '
        'LineToolstripTop
        '
        Me.LineToolstripTop.BackColor = System.Drawing.Color.White
        Me.LineToolstripTop.Color = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.LineToolstripTop.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LineToolstripTop.Location = New System.Drawing.Point(0, 339)
        Me.LineToolstripTop.Name = "LineToolstripTop"
        Me.LineToolstripTop.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LineToolstripTop.PenWidth = 1
        Me.LineToolstripTop.Size = New System.Drawing.Size(636, 1)
        Me.LineToolstripTop.TabIndex = 16
        Me.LineToolstripTop.Text = "Line2"
        '
        'LineTabBottom
        '
        Me.LineTabBottom.BackColor = System.Drawing.Color.White
        Me.LineTabBottom.Color = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.LineTabBottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.LineTabBottom.Location = New System.Drawing.Point(0, 24)
        Me.LineTabBottom.Name = "LineTabBottom"
        Me.LineTabBottom.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LineTabBottom.PenWidth = 1
        Me.LineTabBottom.Size = New System.Drawing.Size(636, 1)
        Me.LineTabBottom.TabIndex = 12
        Me.LineTabBottom.Text = "Line4"
        '
        'InstructionView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.InstructionsPanel)
        Me.Controls.Add(Me.ExamplesPanel)
        Me.Controls.Add(Me.LineToolstripTop)
        Me.Controls.Add(Me.LineTabBottom)
        Me.Controls.Add(Me.PanelTabBoundary)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "InstructionView"
        Me.Size = New System.Drawing.Size(636, 340)
        Me.Panel1.ResumeLayout(False)
        Me.ExamplesPanel.ResumeLayout(False)
        Me.ExamplesPanel.PerformLayout()
        Me.SamplePanel.ResumeLayout(False)
        Me.SamplePanel.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelTabBoundary As System.Windows.Forms.Panel
    Friend WithEvents LineTabBottom As Renvetro.GUI.Line
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabStrip1 As DevComponents.DotNetBar.TabStrip
    Friend WithEvents ShowToggle As Renvetro.GUI.ProgressiveDisclosure
    Friend WithEvents TabItemInstructions As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabItemExamples As DevComponents.DotNetBar.TabItem
    Friend WithEvents LineTabTop As Renvetro.GUI.Line
    Friend WithEvents LineToolstripTop As Renvetro.GUI.Line
    Friend WithEvents ExamplesPanel As System.Windows.Forms.Panel
    Friend WithEvents ExamplesHtmlView As Renvetro.HtmlContent.HtmlContentViewIE
    Friend WithEvents InstructionsPanel As Renvetro.Core.Windows.Desktop.Fenbetix.EditableHtmlview
    Friend WithEvents SamplePanel As System.Windows.Forms.Panel
    Friend WithEvents SampleLink As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LineSampleBottom As Renvetro.GUI.Line
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonPrevious As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

End Class
