<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DashboardWindow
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DashboardWindow))
        Me.TabStrip1 = New DevComponents.DotNetBar.TabStrip()
        Me.TabItemDashboard = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabItemSales = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabItemProfitAndLoss = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabItemMilestones = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.LineTabTop = New Renvetro.GUI.Line()
        Me.Line1 = New Renvetro.GUI.Line()
        Me.Line2 = New Renvetro.GUI.Line()
        Me.Line3 = New Renvetro.GUI.Line()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.LinkLabelReports = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.Panel2 = New Renvetro.GUI.RoundedRectangle()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LabelDescription = New System.Windows.Forms.Label()
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabStrip1
        '
        Me.TabStrip1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabStrip1.Animate = False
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
        Me.TabStrip1.FixedTabSize = New System.Drawing.Size(126, 0)
        Me.TabStrip1.Location = New System.Drawing.Point(456, 4)
        Me.TabStrip1.Name = "TabStrip1"
        Me.TabStrip1.SelectedTab = Me.TabItemDashboard
        Me.TabStrip1.Size = New System.Drawing.Size(366, 29)
        Me.TabStrip1.Style = DevComponents.DotNetBar.eTabStripStyle.Office2007Dock
        Me.TabStrip1.TabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Top
        Me.TabStrip1.TabIndex = 13
        Me.TabStrip1.Tabs.Add(Me.TabItemDashboard)
        Me.TabStrip1.Tabs.Add(Me.TabItemSales)
        Me.TabStrip1.Tabs.Add(Me.TabItemProfitAndLoss)
        Me.TabStrip1.Tabs.Add(Me.TabItemMilestones)
        Me.TabStrip1.Text = "TabStrip"
        '
        'TabItemDashboard
        '
        Me.TabItemDashboard.Name = "TabItemDashboard"
        Me.TabItemDashboard.Text = "Dashboard"
        '
        'TabItemSales
        '
        Me.TabItemSales.Name = "TabItemSales"
        Me.TabItemSales.Text = "Sales"
        '
        'TabItemProfitAndLoss
        '
        Me.TabItemProfitAndLoss.Name = "TabItemProfitAndLoss"
        Me.TabItemProfitAndLoss.Text = "Profit and Loss"
        '
        'TabItemMilestones
        '
        Me.TabItemMilestones.Name = "TabItemMilestones"
        Me.TabItemMilestones.Text = "Milestones"
        '
        'LineTabTop
        '
        Me.LineTabTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LineTabTop.BackColor = System.Drawing.Color.White
        Me.LineTabTop.Color = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.LineTabTop.Location = New System.Drawing.Point(10, 32)
        Me.LineTabTop.Name = "LineTabTop"
        Me.LineTabTop.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LineTabTop.PenWidth = 1
        Me.LineTabTop.Size = New System.Drawing.Size(450, 1)
        Me.LineTabTop.TabIndex = 17
        Me.LineTabTop.Text = "Line1"
        '
        'Line1
        '
        Me.Line1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Line1.BackColor = System.Drawing.Color.White
        Me.Line1.Color = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.Line1.Location = New System.Drawing.Point(10, 32)
        Me.Line1.Name = "Line1"
        Me.Line1.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.Line1.PenWidth = 1
        Me.Line1.Size = New System.Drawing.Size(1, 520)
        Me.Line1.TabIndex = 18
        Me.Line1.Text = "Line1"
        '
        'Line2
        '
        Me.Line2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Line2.BackColor = System.Drawing.Color.White
        Me.Line2.Color = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.Line2.Location = New System.Drawing.Point(822, 32)
        Me.Line2.Name = "Line2"
        Me.Line2.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.Line2.PenWidth = 1
        Me.Line2.Size = New System.Drawing.Size(1, 520)
        Me.Line2.TabIndex = 19
        Me.Line2.Text = "Line2"
        '
        'Line3
        '
        Me.Line3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Line3.BackColor = System.Drawing.Color.White
        Me.Line3.Color = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.Line3.Location = New System.Drawing.Point(10, 551)
        Me.Line3.Name = "Line3"
        Me.Line3.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.Line3.PenWidth = 1
        Me.Line3.Size = New System.Drawing.Size(812, 1)
        Me.Line3.TabIndex = 20
        Me.Line3.Text = "Line1"
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel3.Controls.Add(Me.LinkLabelReports)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.ButtonClose)
        Me.Panel3.Controls.Add(Me.Panel2)
        Me.Panel3.Controls.Add(Me.Panel1)
        Me.Panel3.Location = New System.Drawing.Point(10, 32)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(812, 520)
        Me.Panel3.TabIndex = 22
        '
        'LinkLabelReports
        '
        Me.LinkLabelReports.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkLabelReports.AutoSize = True
        Me.LinkLabelReports.Image = CType(resources.GetObject("LinkLabelReports.Image"), System.Drawing.Image)
        Me.LinkLabelReports.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LinkLabelReports.Location = New System.Drawing.Point(7, 487)
        Me.LinkLabelReports.Name = "LinkLabelReports"
        Me.LinkLabelReports.Padding = New System.Windows.Forms.Padding(24, 6, 0, 6)
        Me.LinkLabelReports.Size = New System.Drawing.Size(68, 25)
        Me.LinkLabelReports.TabIndex = 26
        Me.LinkLabelReports.TabStop = True
        Me.LinkLabelReports.Text = "Reports"
        Me.LinkLabelReports.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(70, 487)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 6, 0, 6)
        Me.Label1.Size = New System.Drawing.Size(339, 25)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = " - export to PowerPoint or print your Dashboard charts for easy sharing."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonClose
        '
        Me.ButtonClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonClose.Location = New System.Drawing.Point(730, 490)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(75, 23)
        Me.ButtonClose.TabIndex = 24
        Me.ButtonClose.Text = "Close"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Border = True
        Me.Panel2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(203, Byte), Integer))
        Me.Panel2.BorderSize = 1
        Me.Panel2.ExpandedClientArea = False
        Me.Panel2.FillColor = System.Drawing.Color.White
        Me.Panel2.Location = New System.Drawing.Point(173, 7)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Radius = 8
        Me.Panel2.Shadow = False
        Me.Panel2.ShadowPosition = System.Drawing.ContentAlignment.BottomLeft
        Me.Panel2.ShadowSize = 8
        Me.Panel2.Size = New System.Drawing.Size(632, 477)
        Me.Panel2.TabIndex = 23
        Me.Panel2.Text = "RoundedRectangle1"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.LabelDescription)
        Me.Panel1.Controls.Add(Me.LabelTitle)
        Me.Panel1.Location = New System.Drawing.Point(9, 7)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(158, 477)
        Me.Panel1.TabIndex = 22
        '
        'LabelDescription
        '
        Me.LabelDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelDescription.Location = New System.Drawing.Point(0, 33)
        Me.LabelDescription.Name = "LabelDescription"
        Me.LabelDescription.Size = New System.Drawing.Size(158, 436)
        Me.LabelDescription.TabIndex = 5
        Me.LabelDescription.Text = resources.GetString("LabelDescription.Text")
        '
        'LabelTitle
        '
        Me.LabelTitle.AutoSize = True
        Me.LabelTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTitle.Location = New System.Drawing.Point(-3, 0)
        Me.LabelTitle.Name = "LabelTitle"
        Me.LabelTitle.Size = New System.Drawing.Size(106, 20)
        Me.LabelTitle.TabIndex = 4
        Me.LabelTitle.Text = "Track Results"
        '
        'DashboardWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.ButtonClose
        Me.ClientSize = New System.Drawing.Size(834, 564)
        Me.Controls.Add(Me.Line3)
        Me.Controls.Add(Me.Line2)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.LineTabTop)
        Me.Controls.Add(Me.TabStrip1)
        Me.Controls.Add(Me.Panel3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(700, 500)
        Me.Name = "DashboardWindow"
        Me.Text = "Management Dashboard"
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabStrip1 As DevComponents.DotNetBar.TabStrip
    Friend WithEvents TabItemDashboard As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabItemSales As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabItemProfitAndLoss As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabItemMilestones As DevComponents.DotNetBar.TabItem
    Friend WithEvents LineTabTop As Renvetro.GUI.Line
    Friend WithEvents Line1 As Renvetro.GUI.Line
    Friend WithEvents Line2 As Renvetro.GUI.Line
    Friend WithEvents Line3 As Renvetro.GUI.Line
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents Panel2 As Renvetro.GUI.RoundedRectangle
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents LinkLabelReports As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
