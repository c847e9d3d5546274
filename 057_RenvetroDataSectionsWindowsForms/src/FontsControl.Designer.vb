<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FontsControl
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.uxHeadingFontDialog = New System.Windows.Forms.Button
        Me.usSubHeadingFontDialog = New System.Windows.Forms.Button
        Me.uxHeadingDescription = New System.Windows.Forms.Label
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.uxSubHeadingDescription = New System.Windows.Forms.Label
        Me.uxHeadingExample = New System.Windows.Forms.Label
        Me.uxSubHeadingExample = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Headings:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 99)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Sub-Headings:"
        '
        'uxHeadingFontDialog
        '
        Me.uxHeadingFontDialog.Location = New System.Drawing.Point(108, 0)
        Me.uxHeadingFontDialog.Name = "uxHeadingFontDialog"
        Me.uxHeadingFontDialog.Size = New System.Drawing.Size(118, 28)
        Me.uxHeadingFontDialog.TabIndex = 4
        Me.uxHeadingFontDialog.Text = "Modify font..."
        Me.uxHeadingFontDialog.UseVisualStyleBackColor = True
        '
        'usSubHeadingFontDialog
        '
        Me.usSubHeadingFontDialog.Location = New System.Drawing.Point(108, 99)
        Me.usSubHeadingFontDialog.Name = "usSubHeadingFontDialog"
        Me.usSubHeadingFontDialog.Size = New System.Drawing.Size(118, 28)
        Me.usSubHeadingFontDialog.TabIndex = 5
        Me.usSubHeadingFontDialog.Text = "Modify font..."
        Me.usSubHeadingFontDialog.UseVisualStyleBackColor = True
        '
        'uxHeadingDescription
        '
        Me.uxHeadingDescription.AutoSize = True
        Me.uxHeadingDescription.Location = New System.Drawing.Point(232, 10)
        Me.uxHeadingDescription.Name = "uxHeadingDescription"
        Me.uxHeadingDescription.Size = New System.Drawing.Size(51, 17)
        Me.uxHeadingDescription.TabIndex = 6
        Me.uxHeadingDescription.Text = "Label3"
        '
        'uxSubHeadingDescription
        '
        Me.uxSubHeadingDescription.AutoSize = True
        Me.uxSubHeadingDescription.Location = New System.Drawing.Point(232, 105)
        Me.uxSubHeadingDescription.Name = "uxSubHeadingDescription"
        Me.uxSubHeadingDescription.Size = New System.Drawing.Size(51, 17)
        Me.uxSubHeadingDescription.TabIndex = 10
        Me.uxSubHeadingDescription.Text = "Label5"
        '
        'uxHeadingExample
        '
        Me.uxHeadingExample.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.uxHeadingExample.Location = New System.Drawing.Point(108, 35)
        Me.uxHeadingExample.Name = "uxHeadingExample"
        Me.uxHeadingExample.Size = New System.Drawing.Size(313, 45)
        Me.uxHeadingExample.TabIndex = 11
        Me.uxHeadingExample.Text = "1.0 Heading"
        '
        'uxSubHeadingExample
        '
        Me.uxSubHeadingExample.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.uxSubHeadingExample.Location = New System.Drawing.Point(108, 135)
        Me.uxSubHeadingExample.Name = "uxSubHeadingExample"
        Me.uxSubHeadingExample.Size = New System.Drawing.Size(313, 45)
        Me.uxSubHeadingExample.TabIndex = 12
        Me.uxSubHeadingExample.Text = "1.1 Sub-Heading"
        '
        'FontsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.uxSubHeadingExample)
        Me.Controls.Add(Me.uxHeadingExample)
        Me.Controls.Add(Me.uxSubHeadingDescription)
        Me.Controls.Add(Me.uxHeadingDescription)
        Me.Controls.Add(Me.usSubHeadingFontDialog)
        Me.Controls.Add(Me.uxHeadingFontDialog)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "FontsControl"
        Me.Size = New System.Drawing.Size(495, 183)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents uxHeadingFontDialog As System.Windows.Forms.Button
    Friend WithEvents usSubHeadingFontDialog As System.Windows.Forms.Button
    Friend WithEvents uxHeadingDescription As System.Windows.Forms.Label
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents uxSubHeadingDescription As System.Windows.Forms.Label
    Friend WithEvents uxHeadingExample As System.Windows.Forms.Label
    Friend WithEvents uxSubHeadingExample As System.Windows.Forms.Label

End Class
