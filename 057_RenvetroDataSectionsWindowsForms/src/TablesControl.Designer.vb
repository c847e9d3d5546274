<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TablesControl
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
        Me.Label2 = New System.Windows.Forms.Label
        Me.uxDefaultTableStyle = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.uxFontDescription = New System.Windows.Forms.Label
        Me.uxModifyFont = New System.Windows.Forms.Button
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 17)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Table Style:"
        '
        'uxDefaultTableStyle
        '
        Me.uxDefaultTableStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.uxDefaultTableStyle.FormattingEnabled = True
        Me.uxDefaultTableStyle.Items.AddRange(New Object() {"Table Classic 1", "Table Colorful 2", "Table Columns 5", "Table Simple 1", "Table List 6", "Table Normal", "Table Wysiwyg"})
        Me.uxDefaultTableStyle.Location = New System.Drawing.Point(0, 20)
        Me.uxDefaultTableStyle.Name = "uxDefaultTableStyle"
        Me.uxDefaultTableStyle.Size = New System.Drawing.Size(187, 24)
        Me.uxDefaultTableStyle.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 204)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "The table style defined here affects the way your tables look when you print or e" & _
            "xport your plan.  This style does not affect the way your tables are displayed o" & _
            "n the screen."
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.uxFontDescription)
        Me.Panel3.Controls.Add(Me.uxModifyFont)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(402, 57)
        Me.Panel3.TabIndex = 25
        '
        'uxFontDescription
        '
        Me.uxFontDescription.AutoSize = True
        Me.uxFontDescription.Location = New System.Drawing.Point(113, 27)
        Me.uxFontDescription.Name = "uxFontDescription"
        Me.uxFontDescription.Size = New System.Drawing.Size(51, 17)
        Me.uxFontDescription.TabIndex = 22
        Me.uxFontDescription.Text = "Label1"
        '
        'uxModifyFont
        '
        Me.uxModifyFont.Location = New System.Drawing.Point(-1, 20)
        Me.uxModifyFont.Name = "uxModifyFont"
        Me.uxModifyFont.Size = New System.Drawing.Size(103, 28)
        Me.uxModifyFont.TabIndex = 0
        Me.uxModifyFont.Text = "Modify font..."
        Me.uxModifyFont.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.uxDefaultTableStyle)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(205, 254)
        Me.Panel1.TabIndex = 26
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(205, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(402, 254)
        Me.Panel2.TabIndex = 27
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.WebBrowser1)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 57)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(402, 197)
        Me.Panel4.TabIndex = 26
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(400, 195)
        Me.WebBrowser1.TabIndex = 11
        '
        'TablesControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "TablesControl"
        Me.Size = New System.Drawing.Size(607, 254)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents uxDefaultTableStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents uxFontDescription As System.Windows.Forms.Label
    Friend WithEvents uxModifyFont As System.Windows.Forms.Button
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser

End Class
