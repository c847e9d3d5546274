<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListboxChooser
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
        Me.ListBox = New System.Windows.Forms.ListBox()
        Me.LabelDescription = New System.Windows.Forms.Label()
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ListBox
        '
        Me.ListBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ListBox.FormattingEnabled = True
        Me.ListBox.Location = New System.Drawing.Point(0, 33)
        Me.ListBox.Name = "ListBox"
        Me.ListBox.Size = New System.Drawing.Size(501, 121)
        Me.ListBox.TabIndex = 0
        '
        'LabelDescription
        '
        Me.LabelDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelDescription.Location = New System.Drawing.Point(0, 154)
        Me.LabelDescription.Name = "LabelDescription"
        Me.LabelDescription.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.LabelDescription.Size = New System.Drawing.Size(501, 219)
        Me.LabelDescription.TabIndex = 1
        Me.LabelDescription.Text = "Description"
        '
        'LabelTitle
        '
        Me.LabelTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelTitle.Location = New System.Drawing.Point(0, 0)
        Me.LabelTitle.Name = "LabelTitle"
        Me.LabelTitle.Padding = New System.Windows.Forms.Padding(0, 3, 0, 10)
        Me.LabelTitle.Size = New System.Drawing.Size(501, 33)
        Me.LabelTitle.TabIndex = 2
        Me.LabelTitle.Text = "Select an option below"
        '
        'ListboxChooser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabelDescription)
        Me.Controls.Add(Me.ListBox)
        Me.Controls.Add(Me.LabelTitle)
        Me.Name = "ListboxChooser"
        Me.Size = New System.Drawing.Size(501, 373)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListBox As System.Windows.Forms.ListBox
    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents LabelTitle As System.Windows.Forms.Label

End Class
