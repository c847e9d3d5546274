<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Workspace_Preview
    Inherits System.Windows.Forms.UserControl

    'UserControl-Overrides dispose to clean up the component list.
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
        Me.HtmlViewIE1 = New Renvetro.HtmlContent.HtmlViewIE()
        Me.SuspendLayout()
        '
        'HtmlViewIE1
        '
        Me.HtmlViewIE1.AutoScroll = True
        Me.HtmlViewIE1.AutoSize = False
        Me.HtmlViewIE1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HtmlViewIE1.Html = Nothing
        Me.HtmlViewIE1.Location = New System.Drawing.Point(0, 0)
        Me.HtmlViewIE1.Margin = New System.Windows.Forms.Padding(0)
        Me.HtmlViewIE1.Name = "HtmlViewIE1"
        Me.HtmlViewIE1.ResourceSchema = Renvetro.HtmlContent.HtmlViewIE.EnumResourceSchema.http
        Me.HtmlViewIE1.Size = New System.Drawing.Size(536, 376)
        Me.HtmlViewIE1.TabIndex = 0
        '
        'Workspace_Preview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.HtmlViewIE1)
        Me.Name = "Workspace_Preview"
        Me.Size = New System.Drawing.Size(536, 376)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HtmlViewIE1 As Renvetro.HtmlContent.HtmlViewIE

End Class
