' Designer half of the YesNo_old control. InitializeComponent creates four buttons (Yes, Yes to
' All, No, No to All) in a row near the bottom of a 476 by 167 surface. Dispose releases the
' designer's component container.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class YesNo_old
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base class still disposes even if releasing the
        ' components throws.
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
        Me.YesB = New System.Windows.Forms.Button
        Me.YesAllB = New System.Windows.Forms.Button
        Me.NoB = New System.Windows.Forms.Button
        Me.NoAllB = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'YesB
        '
        Me.YesB.Location = New System.Drawing.Point(4, 139)
        Me.YesB.Name = "YesB"
        Me.YesB.Size = New System.Drawing.Size(75, 23)
        Me.YesB.TabIndex = 0
        Me.YesB.Text = "Yes"
        Me.YesB.UseVisualStyleBackColor = True
        '
        'YesAllB
        '
        Me.YesAllB.Location = New System.Drawing.Point(86, 138)
        Me.YesAllB.Name = "YesAllB"
        Me.YesAllB.Size = New System.Drawing.Size(75, 23)
        Me.YesAllB.TabIndex = 1
        Me.YesAllB.Text = "Yes to All"
        Me.YesAllB.UseVisualStyleBackColor = True
        '
        'NoB
        '
        Me.NoB.Location = New System.Drawing.Point(168, 139)
        Me.NoB.Name = "NoB"
        Me.NoB.Size = New System.Drawing.Size(75, 23)
        Me.NoB.TabIndex = 2
        Me.NoB.Text = "No"
        Me.NoB.UseVisualStyleBackColor = True
        '
        'NoAllB
        '
        Me.NoAllB.Location = New System.Drawing.Point(250, 139)
        Me.NoAllB.Name = "NoAllB"
        Me.NoAllB.Size = New System.Drawing.Size(75, 23)
        Me.NoAllB.TabIndex = 3
        Me.NoAllB.Text = "No to All"
        Me.NoAllB.UseVisualStyleBackColor = True
        '
        'YesNo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.NoAllB)
        Me.Controls.Add(Me.NoB)
        Me.Controls.Add(Me.YesAllB)
        Me.Controls.Add(Me.YesB)
        Me.Name = "YesNo"
        Me.Size = New System.Drawing.Size(476, 167)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents lets the Handles clauses in the other partial file attach the click handlers once
    ''' InitializeComponent assigns these buttons.
    ''' </summary>
    Friend WithEvents YesB As System.Windows.Forms.Button
    Friend WithEvents YesAllB As System.Windows.Forms.Button
    Friend WithEvents NoB As System.Windows.Forms.Button
    Friend WithEvents NoAllB As System.Windows.Forms.Button

End Class
