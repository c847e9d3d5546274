<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BrowserWindow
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BrowserWindow))
        Me.Minibrowser = New Minibrowser()
        Me.SuspendLayout()
        '
        'Minibrowser
        '
        Me.Minibrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Minibrowser.Location = New System.Drawing.Point(0, 0)
        Me.Minibrowser.Name = "Minibrowser"
        Me.Minibrowser.Size = New System.Drawing.Size(524, 476)
        Me.Minibrowser.TabIndex = 0
        '
        'BrowserWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(524, 476)
        Me.Controls.Add(Me.Minibrowser)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "BrowserWindow"
        Me.Text = "Resources"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Minibrowser As Minibrowser
End Class
