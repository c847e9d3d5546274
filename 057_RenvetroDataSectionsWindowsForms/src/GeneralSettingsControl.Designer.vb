<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GeneralSettingsControl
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
        Dim PageOrientationLabel As System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.uxPageBreaking = New System.Windows.Forms.ComboBox
        Me.uxIncludeSection = New System.Windows.Forms.CheckBox
        Me.uxItemNumbering = New System.Windows.Forms.CheckBox
        Me.uxPageOrientation = New System.Windows.Forms.ComboBox
        Me.uxInclude2ndYearCharts = New System.Windows.Forms.CheckBox
        Me.uxInclude2ndYearTables = New System.Windows.Forms.CheckBox
        Me.uxPremierItems = New System.Windows.Forms.GroupBox
        Me.uxPageBreakingPanel = New System.Windows.Forms.Panel
        Me.uxPageOrientationPanel = New System.Windows.Forms.Panel
        Me.uxTableViewPanel = New System.Windows.Forms.Panel
        Me.MonthlyTablesViewLabel = New System.Windows.Forms.Label
        Me.uxMonthlyTablesView = New System.Windows.Forms.ComboBox()
        PageOrientationLabel = New System.Windows.Forms.Label
        Me.uxPremierItems.SuspendLayout()
        Me.uxPageBreakingPanel.SuspendLayout()
        Me.uxPageOrientationPanel.SuspendLayout()
        Me.uxTableViewPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PageOrientationLabel
        '
        PageOrientationLabel.AutoSize = True
        PageOrientationLabel.Location = New System.Drawing.Point(0, 0)
        PageOrientationLabel.Name = "PageOrientationLabel"
        PageOrientationLabel.Size = New System.Drawing.Size(119, 17)
        PageOrientationLabel.TabIndex = 9
        PageOrientationLabel.Text = "Page Orientation:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 17)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Page Breaking:"
        '
        'uxPageBreaking
        '
        Me.uxPageBreaking.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.uxPageBreaking.FormattingEnabled = True
        Me.uxPageBreaking.Location = New System.Drawing.Point(0, 23)
        Me.uxPageBreaking.Name = "uxPageBreaking"
        Me.uxPageBreaking.Size = New System.Drawing.Size(196, 24)
        Me.uxPageBreaking.TabIndex = 4
        '
        'uxIncludeSection
        '
        Me.uxIncludeSection.AutoSize = True
        Me.uxIncludeSection.Location = New System.Drawing.Point(0, 0)
        Me.uxIncludeSection.Name = "uxIncludeSection"
        Me.uxIncludeSection.Size = New System.Drawing.Size(255, 21)
        Me.uxIncludeSection.TabIndex = 3
        Me.uxIncludeSection.Text = "Include this section when publishing"
        Me.uxIncludeSection.UseVisualStyleBackColor = True
        '
        'uxItemNumbering
        '
        Me.uxItemNumbering.Location = New System.Drawing.Point(0, 30)
        Me.uxItemNumbering.Name = "uxItemNumbering"
        Me.uxItemNumbering.Size = New System.Drawing.Size(184, 24)
        Me.uxItemNumbering.TabIndex = 9
        Me.uxItemNumbering.Text = "Use Item Numbering"
        '
        'uxPageOrientation
        '
        Me.uxPageOrientation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.uxPageOrientation.FormattingEnabled = True
        Me.uxPageOrientation.Items.AddRange(New Object() {"Portrait", "Landscape"})
        Me.uxPageOrientation.Location = New System.Drawing.Point(0, 23)
        Me.uxPageOrientation.Name = "uxPageOrientation"
        Me.uxPageOrientation.Size = New System.Drawing.Size(193, 24)
        Me.uxPageOrientation.TabIndex = 10
        '
        'uxInclude2ndYearCharts
        '
        Me.uxInclude2ndYearCharts.AutoSize = True
        Me.uxInclude2ndYearCharts.Location = New System.Drawing.Point(178, 25)
        Me.uxInclude2ndYearCharts.Name = "uxInclude2ndYearCharts"
        Me.uxInclude2ndYearCharts.Size = New System.Drawing.Size(133, 21)
        Me.uxInclude2ndYearCharts.TabIndex = 20
        Me.uxInclude2ndYearCharts.Text = "2nd Year Charts"
        Me.uxInclude2ndYearCharts.UseVisualStyleBackColor = True
        '
        'uxInclude2ndYearTables
        '
        Me.uxInclude2ndYearTables.AutoSize = True
        Me.uxInclude2ndYearTables.Location = New System.Drawing.Point(23, 25)
        Me.uxInclude2ndYearTables.Name = "uxInclude2ndYearTables"
        Me.uxInclude2ndYearTables.Size = New System.Drawing.Size(135, 21)
        Me.uxInclude2ndYearTables.TabIndex = 19
        Me.uxInclude2ndYearTables.Text = "2nd Year Tables"
        Me.uxInclude2ndYearTables.UseVisualStyleBackColor = True
        '
        'uxPremierItems
        '
        Me.uxPremierItems.Controls.Add(Me.uxInclude2ndYearCharts)
        Me.uxPremierItems.Controls.Add(Me.uxInclude2ndYearTables)
        Me.uxPremierItems.Location = New System.Drawing.Point(0, 180)
        Me.uxPremierItems.Name = "uxPremierItems"
        Me.uxPremierItems.Size = New System.Drawing.Size(397, 62)
        Me.uxPremierItems.TabIndex = 21
        Me.uxPremierItems.TabStop = False
        Me.uxPremierItems.Text = "Include these items when publishing this section"
        '
        'uxPageBreakingPanel
        '
        Me.uxPageBreakingPanel.Controls.Add(Me.Label1)
        Me.uxPageBreakingPanel.Controls.Add(Me.uxPageBreaking)
        Me.uxPageBreakingPanel.Location = New System.Drawing.Point(0, 62)
        Me.uxPageBreakingPanel.Name = "uxPageBreakingPanel"
        Me.uxPageBreakingPanel.Size = New System.Drawing.Size(210, 49)
        Me.uxPageBreakingPanel.TabIndex = 22
        '
        'uxPageOrientationPanel
        '
        Me.uxPageOrientationPanel.Controls.Add(PageOrientationLabel)
        Me.uxPageOrientationPanel.Controls.Add(Me.uxPageOrientation)
        Me.uxPageOrientationPanel.Controls.Add(Me.uxTableViewPanel)
        Me.uxPageOrientationPanel.Location = New System.Drawing.Point(0, 120)
        Me.uxPageOrientationPanel.Name = "uxPageOrientationPanel"
        Me.uxPageOrientationPanel.Size = New System.Drawing.Size(414, 50)
        Me.uxPageOrientationPanel.TabIndex = 23
        '
        'uxTableViewPanel
        '
        Me.uxTableViewPanel.Controls.Add(Me.MonthlyTablesViewLabel)
        Me.uxTableViewPanel.Controls.Add(Me.uxMonthlyTablesView)
        Me.uxTableViewPanel.Location = New System.Drawing.Point(214, 0)
        Me.uxTableViewPanel.Name = "uxTableViewPanel"
        Me.uxTableViewPanel.Size = New System.Drawing.Size(191, 60)
        Me.uxTableViewPanel.TabIndex = 14
        '
        'MonthlyTablesViewLabel
        '
        Me.MonthlyTablesViewLabel.AutoSize = True
        Me.MonthlyTablesViewLabel.Location = New System.Drawing.Point(3, 0)
        Me.MonthlyTablesViewLabel.Name = "MonthlyTablesViewLabel"
        Me.MonthlyTablesViewLabel.Size = New System.Drawing.Size(168, 17)
        Me.MonthlyTablesViewLabel.TabIndex = 14
        Me.MonthlyTablesViewLabel.Text = "Table view for publishing:"
        '
        'uxMonthlyTablesView
        '
        Me.uxMonthlyTablesView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.uxMonthlyTablesView.FormattingEnabled = True
        Me.uxMonthlyTablesView.Items.AddRange(New Object() {"Portrait", "Landscape"})
        Me.uxMonthlyTablesView.Location = New System.Drawing.Point(3, 23)
        Me.uxMonthlyTablesView.Name = "uxMonthlyTablesView"
        Me.uxMonthlyTablesView.Size = New System.Drawing.Size(180, 24)
        Me.uxMonthlyTablesView.TabIndex = 13
        '
        'GeneralSettingsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.uxPageOrientationPanel)
        Me.Controls.Add(Me.uxPageBreakingPanel)
        Me.Controls.Add(Me.uxPremierItems)
        Me.Controls.Add(Me.uxItemNumbering)
        Me.Controls.Add(Me.uxIncludeSection)
        Me.Name = "GeneralSettingsControl"
        Me.Size = New System.Drawing.Size(644, 296)
        Me.uxPremierItems.ResumeLayout(False)
        Me.uxPremierItems.PerformLayout()
        Me.uxPageBreakingPanel.ResumeLayout(False)
        Me.uxPageBreakingPanel.PerformLayout()
        Me.uxPageOrientationPanel.ResumeLayout(False)
        Me.uxPageOrientationPanel.PerformLayout()
        Me.uxTableViewPanel.ResumeLayout(False)
        Me.uxTableViewPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents uxPageBreaking As System.Windows.Forms.ComboBox
    Friend WithEvents uxIncludeSection As System.Windows.Forms.CheckBox
    Friend WithEvents uxItemNumbering As System.Windows.Forms.CheckBox
    Friend WithEvents uxPageOrientation As System.Windows.Forms.ComboBox
    Friend WithEvents uxInclude2ndYearCharts As System.Windows.Forms.CheckBox
    Friend WithEvents uxInclude2ndYearTables As System.Windows.Forms.CheckBox
    Friend WithEvents uxPremierItems As System.Windows.Forms.GroupBox
    Friend WithEvents uxPageBreakingPanel As System.Windows.Forms.Panel
    Friend WithEvents uxPageOrientationPanel As System.Windows.Forms.Panel
    Friend WithEvents uxTableViewPanel As System.Windows.Forms.Panel
    Friend WithEvents MonthlyTablesViewLabel As System.Windows.Forms.Label
    Friend WithEvents uxMonthlyTablesView As System.Windows.Forms.ComboBox

End Class
