<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlashBrowserWindow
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FlashBrowserWindow))
        Me.FlashBrowser1 = New Renvetro.Minibrowser.FlashBrowserControl()
        Me.SuspendLayout()
        '
        'FlashBrowser1
        '
        Me.FlashBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlashBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.FlashBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.FlashBrowser1.Name = "FlashBrowser1"
        Me.FlashBrowser1.Size = New System.Drawing.Size(577, 428)
        Me.FlashBrowser1.TabIndex = 0
        '
        'FlashBrowserWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(577, 428)
        Me.Controls.Add(Me.FlashBrowser1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FlashBrowserWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Resources"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlashBrowser1 As Renvetro.Minibrowser.FlashBrowserControl
End Class
