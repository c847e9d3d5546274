<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeChartEditor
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
        Me.TreeviewPanel = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.TabStrip1 = New DevComponents.DotNetBar.TabStrip
        Me.DescriptionTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.ChartTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TextEditorPanel = New System.Windows.Forms.Panel
        Me.DisplayTreeChart1 = New Renvetro.TreeCharts.Windows.Forms.DisplayTreeChart
        Me.WrappedTextEditor1 = New Renvetro.TreeCharts.Windows.Forms.WrappedTextEditor
        Me.WrappedTreeview1 = New Renvetro.TreeCharts.Windows.Forms.WrappedTreeview
        Me.TreeviewPanel.SuspendLayout()
        Me.TextEditorPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeviewPanel
        '
        Me.TreeviewPanel.Controls.Add(Me.WrappedTreeview1)
        Me.TreeviewPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeviewPanel.Location = New System.Drawing.Point(0, 0)
        Me.TreeviewPanel.Margin = New System.Windows.Forms.Padding(2)
        Me.TreeviewPanel.Name = "TreeviewPanel"
        Me.TreeviewPanel.Size = New System.Drawing.Size(168, 280)
        Me.TreeviewPanel.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(168, 0)
        Me.Splitter1.Margin = New System.Windows.Forms.Padding(2)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(2, 280)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'TabStrip1
        '
        Me.TabStrip1.AntiAlias = True
        Me.TabStrip1.AutoSelectAttachedControl = True
        Me.TabStrip1.CanReorderTabs = False
        Me.TabStrip1.CloseButtonVisible = True
        Me.TabStrip1.ColorScheme.TabBackground = System.Drawing.Color.Transparent
        Me.TabStrip1.ColorScheme.TabBackground2 = System.Drawing.Color.Transparent
        Me.TabStrip1.ColorScheme.TabItemBackground = System.Drawing.Color.Transparent
        Me.TabStrip1.ColorScheme.TabItemBackground2 = System.Drawing.Color.Transparent
        Me.TabStrip1.ColorScheme.TabItemBackgroundColorBlend.AddRange(New DevComponents.DotNetBar.BackgroundColorBlend() {New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(249, Byte), Integer)), 0.0!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(182, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(245, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(230, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(250, Byte), Integer)), 1.0!)})
        Me.TabStrip1.ColorScheme.TabItemHotBackgroundColorBlend.AddRange(New DevComponents.DotNetBar.BackgroundColorBlend() {New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(235, Byte), Integer)), 0.0!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(168, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(89, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(141, Byte), Integer)), 1.0!)})
        Me.TabStrip1.ColorScheme.TabItemSelectedBackground = System.Drawing.Color.White
        Me.TabStrip1.ColorScheme.TabItemSelectedBackground2 = System.Drawing.Color.White
        Me.TabStrip1.ColorScheme.TabItemSelectedBorder = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.TabStrip1.ColorScheme.TabItemSelectedBorderLight = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TabStrip1.FixedTabSize = New System.Drawing.Size(80, 0)
        Me.TabStrip1.Location = New System.Drawing.Point(0, 260)
        Me.TabStrip1.Name = "TabStrip1"
        Me.TabStrip1.SelectedTab = Me.ChartTabItem
        Me.TabStrip1.Size = New System.Drawing.Size(299, 20)
        Me.TabStrip1.Style = CType(10, DevComponents.DotNetBar.eTabStripStyle)
        Me.TabStrip1.TabIndex = 1
        Me.TabStrip1.Tabs.Add(Me.ChartTabItem)
        Me.TabStrip1.Tabs.Add(Me.DescriptionTabItem)
        Me.TabStrip1.Text = "TabStrip1"
        '
        'DescriptionTabItem
        '
        Me.DescriptionTabItem.Name = "DescriptionTabItem"
        Me.DescriptionTabItem.Text = "Description"
        '
        'ChartTabItem
        '
        Me.ChartTabItem.Name = "ChartTabItem"
        Me.ChartTabItem.Text = "Chart"
        '
        'TextEditorPanel
        '
        Me.TextEditorPanel.Controls.Add(Me.DisplayTreeChart1)
        Me.TextEditorPanel.Controls.Add(Me.WrappedTextEditor1)
        Me.TextEditorPanel.Controls.Add(Me.TabStrip1)
        Me.TextEditorPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextEditorPanel.Location = New System.Drawing.Point(170, 0)
        Me.TextEditorPanel.Margin = New System.Windows.Forms.Padding(2)
        Me.TextEditorPanel.Name = "TextEditorPanel"
        Me.TextEditorPanel.Size = New System.Drawing.Size(299, 280)
        Me.TextEditorPanel.TabIndex = 2
        '
        'DisplayTreeChart1
        '
        Me.DisplayTreeChart1.AutoScroll = True
        Me.DisplayTreeChart1.BackColor = System.Drawing.Color.White
        Me.DisplayTreeChart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DisplayTreeChart1.ImageFormat = System.Drawing.Imaging.ImageFormat.Wmf
        Me.DisplayTreeChart1.Location = New System.Drawing.Point(0, 0)
        Me.DisplayTreeChart1.Margin = New System.Windows.Forms.Padding(0)
        Me.DisplayTreeChart1.Model = Nothing
        Me.DisplayTreeChart1.Name = "DisplayTreeChart1"
        Me.DisplayTreeChart1.Size = New System.Drawing.Size(299, 260)
        Me.DisplayTreeChart1.TabIndex = 2
        '
        'WrappedTextEditor1
        '
        Me.WrappedTextEditor1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WrappedTextEditor1.IsDirty = False
        Me.WrappedTextEditor1.Location = New System.Drawing.Point(0, 0)
        Me.WrappedTextEditor1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.WrappedTextEditor1.Name = "WrappedTextEditor1"
        Me.WrappedTextEditor1.SelectedItem = Nothing
        Me.WrappedTextEditor1.Size = New System.Drawing.Size(299, 260)
        Me.WrappedTextEditor1.TabIndex = 3
        Me.WrappedTextEditor1.Title = "Hello World"
        Me.WrappedTextEditor1.Visible = False
        '
        'WrappedTreeview1
        '
        Me.WrappedTreeview1.Commands = Nothing
        Me.WrappedTreeview1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WrappedTreeview1.Location = New System.Drawing.Point(0, 0)
        Me.WrappedTreeview1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.WrappedTreeview1.Model = Nothing
        Me.WrappedTreeview1.Name = "WrappedTreeview1"
        Me.WrappedTreeview1.SelectedItem = Nothing
        Me.WrappedTreeview1.Size = New System.Drawing.Size(168, 280)
        Me.WrappedTreeview1.TabIndex = 0
        '
        'TreeChartEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TextEditorPanel)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeviewPanel)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "TreeChartEditor"
        Me.Size = New System.Drawing.Size(469, 280)
        Me.TreeviewPanel.ResumeLayout(False)
        Me.TextEditorPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeviewPanel As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents WrappedTreeview1 As Renvetro.TreeCharts.Windows.Forms.WrappedTreeview
    Friend WithEvents TabStrip1 As DevComponents.DotNetBar.TabStrip
    Friend WithEvents ChartTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents DescriptionTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents WrappedTextEditor1 As Renvetro.TreeCharts.Windows.Forms.WrappedTextEditor
    Friend WithEvents DisplayTreeChart1 As Renvetro.TreeCharts.Windows.Forms.DisplayTreeChart
    Friend WithEvents TextEditorPanel As System.Windows.Forms.Panel

End Class
