<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlanItemProperties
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
        Me.uxTitle = New System.Windows.Forms.TextBox
        Me.uxTitleLabel = New System.Windows.Forms.Label
        Me.uxLastModifiedLabel = New System.Windows.Forms.Label
        Me.uxLastModified = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'uxTitle
        '
        Me.uxTitle.Location = New System.Drawing.Point(105, 0)
        Me.uxTitle.Name = "uxTitle"
        Me.uxTitle.Size = New System.Drawing.Size(334, 22)
        Me.uxTitle.TabIndex = 0
        '
        'uxTitleLabel
        '
        Me.uxTitleLabel.AutoSize = True
        Me.uxTitleLabel.Location = New System.Drawing.Point(0, 0)
        Me.uxTitleLabel.Name = "uxTitleLabel"
        Me.uxTitleLabel.Size = New System.Drawing.Size(39, 17)
        Me.uxTitleLabel.TabIndex = 1
        Me.uxTitleLabel.Text = "Title:"
        '
        'uxLastModifiedLabel
        '
        Me.uxLastModifiedLabel.AutoSize = True
        Me.uxLastModifiedLabel.Location = New System.Drawing.Point(3, 37)
        Me.uxLastModifiedLabel.Name = "uxLastModifiedLabel"
        Me.uxLastModifiedLabel.Size = New System.Drawing.Size(96, 17)
        Me.uxLastModifiedLabel.TabIndex = 3
        Me.uxLastModifiedLabel.Text = "Last Modified:"
        '
        'uxLastModified
        '
        Me.uxLastModified.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.uxLastModified.Location = New System.Drawing.Point(105, 37)
        Me.uxLastModified.Name = "uxLastModified"
        Me.uxLastModified.Size = New System.Drawing.Size(195, 22)
        Me.uxLastModified.TabIndex = 4
        Me.uxLastModified.Text = "Label1"
        '
        'PlanItemProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.uxLastModified)
        Me.Controls.Add(Me.uxLastModifiedLabel)
        Me.Controls.Add(Me.uxTitleLabel)
        Me.Controls.Add(Me.uxTitle)
        Me.Name = "PlanItemProperties"
        Me.Size = New System.Drawing.Size(451, 76)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents uxTitle As System.Windows.Forms.TextBox
    Friend WithEvents uxTitleLabel As System.Windows.Forms.Label
    Friend WithEvents uxLastModifiedLabel As System.Windows.Forms.Label
    Friend WithEvents uxLastModified As System.Windows.Forms.Label

End Class
