<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SummaryPanel2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SummaryPanel2))
        Me.DescriptionHtml = New Renvetro.HtmlContent.HtmlView
        Me.SettingLabel = New System.Windows.Forms.Label
        Me.ImageBox = New System.Windows.Forms.PictureBox
        Me.ViewGroup = New System.Windows.Forms.GroupBox
        Me.ListWizard = New Renvetro.Wizard.ListWizard
        CType(Me.ImageBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ViewGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionHtml
        '
        Me.DescriptionHtml.Action = Nothing
        Me.DescriptionHtml.Html = resources.GetString("DescriptionHtml.Html")
        Me.DescriptionHtml.Location = New System.Drawing.Point(10, 235)
        Me.DescriptionHtml.Margin = New System.Windows.Forms.Padding(0)
        Me.DescriptionHtml.Name = "DescriptionHtml"
        Me.DescriptionHtml.Size = New System.Drawing.Size(166, 285)
        Me.DescriptionHtml.TabIndex = 7
        '
        'SettingLabel
        '
        Me.SettingLabel.Location = New System.Drawing.Point(0, 162)
        Me.SettingLabel.Margin = New System.Windows.Forms.Padding(4)
        Me.SettingLabel.Name = "SettingLabel"
        Me.SettingLabel.Size = New System.Drawing.Size(165, 69)
        Me.SettingLabel.TabIndex = 5
        Me.SettingLabel.Text = "Table Settings"
        Me.SettingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImageBox
        '
        Me.ImageBox.Location = New System.Drawing.Point(0, 0)
        Me.ImageBox.Margin = New System.Windows.Forms.Padding(0)
        Me.ImageBox.Name = "ImageBox"
        Me.ImageBox.Size = New System.Drawing.Size(150, 150)
        Me.ImageBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.ImageBox.TabIndex = 6
        Me.ImageBox.TabStop = False
        '
        'ViewGroup
        '
        Me.ViewGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewGroup.Controls.Add(Me.ListWizard)
        Me.ViewGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ViewGroup.Location = New System.Drawing.Point(192, 4)
        Me.ViewGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.ViewGroup.MaximumSize = New System.Drawing.Size(540, 550)
        Me.ViewGroup.MinimumSize = New System.Drawing.Size(540, 0)
        Me.ViewGroup.Name = "ViewGroup"
        Me.ViewGroup.Padding = New System.Windows.Forms.Padding(13, 12, 13, 12)
        Me.ViewGroup.Size = New System.Drawing.Size(540, 550)
        Me.ViewGroup.TabIndex = 8
        Me.ViewGroup.TabStop = False
        Me.ViewGroup.Text = "Table Settings"
        '
        'ListWizard
        '
        Me.ListWizard.AllowLink = True
        Me.ListWizard.AutoHeight = True
        Me.ListWizard.Dock = System.Windows.Forms.DockStyle.Top
        Me.ListWizard.HandleNavigation = False
        Me.ListWizard.Location = New System.Drawing.Point(13, 27)
        Me.ListWizard.Margin = New System.Windows.Forms.Padding(5)
        Me.ListWizard.Name = "ListWizard"
        Me.ListWizard.ShowCheckBoxes = False
        Me.ListWizard.Size = New System.Drawing.Size(514, 561)
        Me.ListWizard.StateImageList = Nothing
        Me.ListWizard.StepHeading = "Change Selected Setting"
        Me.ListWizard.TabIndex = 0
        Me.ListWizard.ViewHeight = 300
        '
        'SummaryPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ViewGroup)
        Me.Controls.Add(Me.DescriptionHtml)
        Me.Controls.Add(Me.SettingLabel)
        Me.Controls.Add(Me.ImageBox)
        Me.Name = "SummaryPanel2"
        Me.Size = New System.Drawing.Size(748, 573)
        CType(Me.ImageBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ViewGroup.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DescriptionHtml As Renvetro.HtmlContent.HtmlView
    Friend WithEvents SettingLabel As System.Windows.Forms.Label
    Friend WithEvents ImageBox As System.Windows.Forms.PictureBox
    Friend WithEvents ViewGroup As System.Windows.Forms.GroupBox
    Protected WithEvents ListWizard As Renvetro.Wizard.ListWizard

End Class
