<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReviewView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReviewView))
        Me.PictureBoxFailure = New System.Windows.Forms.PictureBox()
        Me.PictureBoxSuccess = New System.Windows.Forms.PictureBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.HtmlViewDescription = New Renvetro.HtmlContent.HtmlView()
        Me.HtmlViewResult = New Renvetro.HtmlContent.HtmlView()
        Me.LinkLabelHelp = New System.Windows.Forms.LinkLabel()
        CType(Me.PictureBoxFailure, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxSuccess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBoxFailure
        '
        Me.PictureBoxFailure.Image = CType(resources.GetObject("PictureBoxFailure.Image"), System.Drawing.Image)
        Me.PictureBoxFailure.Location = New System.Drawing.Point(14, 12)
        Me.PictureBoxFailure.Name = "PictureBoxFailure"
        Me.PictureBoxFailure.Size = New System.Drawing.Size(48, 48)
        Me.PictureBoxFailure.TabIndex = 0
        Me.PictureBoxFailure.TabStop = False
        '
        'PictureBoxSuccess
        '
        Me.PictureBoxSuccess.Image = CType(resources.GetObject("PictureBoxSuccess.Image"), System.Drawing.Image)
        Me.PictureBoxSuccess.Location = New System.Drawing.Point(14, 12)
        Me.PictureBoxSuccess.Name = "PictureBoxSuccess"
        Me.PictureBoxSuccess.Size = New System.Drawing.Size(48, 48)
        Me.PictureBoxSuccess.TabIndex = 1
        Me.PictureBoxSuccess.TabStop = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.Controls.Add(Me.HtmlViewDescription)
        Me.FlowLayoutPanel1.Controls.Add(Me.HtmlViewResult)
        Me.FlowLayoutPanel1.Controls.Add(Me.LinkLabelHelp)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(79, 12)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(453, 368)
        Me.FlowLayoutPanel1.TabIndex = 6
        Me.FlowLayoutPanel1.WrapContents = False
        '
        'HtmlViewDescription
        '
        Me.HtmlViewDescription.Action = Nothing
        Me.HtmlViewDescription.Html = ""
        Me.HtmlViewDescription.Location = New System.Drawing.Point(0, 0)
        Me.HtmlViewDescription.Margin = New System.Windows.Forms.Padding(0)
        Me.HtmlViewDescription.Name = "HtmlViewDescription"
        Me.HtmlViewDescription.Size = New System.Drawing.Size(3, 3)
        Me.HtmlViewDescription.TabIndex = 8
        '
        'HtmlViewResult
        '
        Me.HtmlViewResult.Action = Nothing
        Me.HtmlViewResult.Html = ""
        Me.HtmlViewResult.Location = New System.Drawing.Point(0, 3)
        Me.HtmlViewResult.Margin = New System.Windows.Forms.Padding(0)
        Me.HtmlViewResult.Name = "HtmlViewResult"
        Me.HtmlViewResult.Size = New System.Drawing.Size(3, 3)
        Me.HtmlViewResult.TabIndex = 9
        '
        'LinkLabelHelp
        '
        Me.LinkLabelHelp.AutoSize = True
        Me.LinkLabelHelp.Location = New System.Drawing.Point(0, 6)
        Me.LinkLabelHelp.Margin = New System.Windows.Forms.Padding(0)
        Me.LinkLabelHelp.Name = "LinkLabelHelp"
        Me.LinkLabelHelp.Size = New System.Drawing.Size(143, 13)
        Me.LinkLabelHelp.TabIndex = 10
        Me.LinkLabelHelp.TabStop = True
        Me.LinkLabelHelp.Text = "How do I solve this problem?"
        '
        'ReviewView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.PictureBoxSuccess)
        Me.Controls.Add(Me.PictureBoxFailure)
        Me.Name = "ReviewView"
        Me.Size = New System.Drawing.Size(546, 383)
        CType(Me.PictureBoxFailure, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxSuccess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBoxFailure As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxSuccess As System.Windows.Forms.PictureBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents HtmlViewDescription As HtmlContent.HtmlView
    Friend WithEvents HtmlViewResult As HtmlContent.HtmlView
    Friend WithEvents LinkLabelHelp As System.Windows.Forms.LinkLabel
End Class
