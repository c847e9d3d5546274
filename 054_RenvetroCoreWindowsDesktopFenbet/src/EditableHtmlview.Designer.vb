<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditableHtmlview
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
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.PopupHtmlView = New Renvetro.HtmlContent.PopupHtmlViewIE()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Info
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.TextBox1.Location = New System.Drawing.Point(0, 0)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(383, 354)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Visible = False
        '
        'PopupHtmlView
        '
        Me.PopupHtmlView.AutoScroll = True
        Me.PopupHtmlView.AutoSize = False
        Me.PopupHtmlView.BackColor = System.Drawing.SystemColors.Info
        Me.PopupHtmlView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PopupHtmlView.ForeColor = System.Drawing.SystemColors.InfoText
        Me.PopupHtmlView.Html = Nothing
        Me.PopupHtmlView.Location = New System.Drawing.Point(0, 0)
        Me.PopupHtmlView.Margin = New System.Windows.Forms.Padding(6)
        Me.PopupHtmlView.Name = "PopupHtmlView"
        Me.PopupHtmlView.PopupHtml = Nothing
        Me.PopupHtmlView.ResourceSchema = CType(0, Renvetro.HtmlContent.HtmlViewIE.EnumResourceSchema)
        Me.PopupHtmlView.Size = New System.Drawing.Size(383, 354)
        Me.PopupHtmlView.TabIndex = 2
        '
        'EditableHtmlview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PopupHtmlView)
        Me.Controls.Add(Me.TextBox1)
        Me.Name = "EditableHtmlview"
        Me.Size = New System.Drawing.Size(383, 354)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents PopupHtmlView As Renvetro.HtmlContent.PopupHtmlViewIE

End Class
