<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextBox
   Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
      Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
        Me.LabelCaption = New System.Windows.Forms.Label
        Me.TextBoxValue = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoSize = True
        Me.LabelCaption.Location = New System.Drawing.Point(66, 3)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(39, 13)
        Me.LabelCaption.TabIndex = 0
        Me.LabelCaption.Text = "Label1"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxValue
        '
        Me.TextBoxValue.Location = New System.Drawing.Point(111, 0)
        Me.TextBoxValue.Name = "TextBoxValue"
        Me.TextBoxValue.Size = New System.Drawing.Size(236, 20)
        Me.TextBoxValue.TabIndex = 1
        '
        'TextBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TextBoxValue)
        Me.Controls.Add(Me.LabelCaption)
        Me.Name = "TextBox"
        Me.Size = New System.Drawing.Size(394, 28)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
   Friend WithEvents LabelCaption As System.Windows.Forms.Label
   Friend WithEvents TextBoxValue As System.Windows.Forms.TextBox

End Class
