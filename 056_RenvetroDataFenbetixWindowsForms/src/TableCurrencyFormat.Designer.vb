<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableCurrencyFormat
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
        Me.uxCurrencySymbol = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'uxCurrencySymbol
        '
        Me.uxCurrencySymbol.FormattingEnabled = True
        Me.uxCurrencySymbol.Location = New System.Drawing.Point(138, 0)
        Me.uxCurrencySymbol.Name = "uxCurrencySymbol"
        Me.uxCurrencySymbol.Size = New System.Drawing.Size(121, 24)
        Me.uxCurrencySymbol.Sorted = True
        Me.uxCurrencySymbol.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Currency Symbol:"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(0, 55)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(166, 31)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Apply currency format"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(182, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(192, 66)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Apply the currency symbol above to all your plan's table and chart currency forma" & _
            "tting."
        '
        'TableCurrencyFormat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.uxCurrencySymbol)
        Me.Name = "TableCurrencyFormat"
        Me.Size = New System.Drawing.Size(412, 150)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents uxCurrencySymbol As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
