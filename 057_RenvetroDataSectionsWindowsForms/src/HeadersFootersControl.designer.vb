<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HeadersFootersControl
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
        Me.uxInsertDate = New System.Windows.Forms.Button()
        Me.uxInsertPageNumber = New System.Windows.Forms.Button()
        Me.uxInsertTime = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.uxFontDescription = New System.Windows.Forms.Label()
        Me.uxModifyFont = New System.Windows.Forms.Button()
        Me.uxOptionsLabel = New System.Windows.Forms.Label()
        Me.uxUseHeaderFooter = New System.Windows.Forms.ComboBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.uxTextLeft = New System.Windows.Forms.TextBox()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.uxTextCenter = New System.Windows.Forms.TextBox()
        Me.uxTextRight = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'uxInsertDate
        '
        Me.uxInsertDate.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.uxInsertDate.Location = New System.Drawing.Point(155, 6)
        Me.uxInsertDate.Name = "uxInsertDate"
        Me.uxInsertDate.Size = New System.Drawing.Size(112, 28)
        Me.uxInsertDate.TabIndex = 10
        Me.uxInsertDate.Text = "Insert date"
        Me.uxInsertDate.UseVisualStyleBackColor = True
        '
        'uxInsertPageNumber
        '
        Me.uxInsertPageNumber.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.uxInsertPageNumber.Location = New System.Drawing.Point(273, 6)
        Me.uxInsertPageNumber.Name = "uxInsertPageNumber"
        Me.uxInsertPageNumber.Size = New System.Drawing.Size(153, 28)
        Me.uxInsertPageNumber.TabIndex = 11
        Me.uxInsertPageNumber.Text = "Insert Page Number"
        Me.uxInsertPageNumber.UseVisualStyleBackColor = True
        '
        'uxInsertTime
        '
        Me.uxInsertTime.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.uxInsertTime.Location = New System.Drawing.Point(432, 6)
        Me.uxInsertTime.Name = "uxInsertTime"
        Me.uxInsertTime.Size = New System.Drawing.Size(112, 28)
        Me.uxInsertTime.TabIndex = 12
        Me.uxInsertTime.Text = "Insert Time"
        Me.uxInsertTime.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.uxOptionsLabel)
        Me.Panel1.Controls.Add(Me.uxUseHeaderFooter)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(683, 62)
        Me.Panel1.TabIndex = 15
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.uxFontDescription)
        Me.Panel3.Controls.Add(Me.uxModifyFont)
        Me.Panel3.Location = New System.Drawing.Point(290, 20)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(390, 31)
        Me.Panel3.TabIndex = 24
        '
        'uxFontDescription
        '
        Me.uxFontDescription.AutoSize = True
        Me.uxFontDescription.Location = New System.Drawing.Point(114, 7)
        Me.uxFontDescription.Name = "uxFontDescription"
        Me.uxFontDescription.Size = New System.Drawing.Size(51, 17)
        Me.uxFontDescription.TabIndex = 22
        Me.uxFontDescription.Text = "Label1"
        '
        'uxModifyFont
        '
        Me.uxModifyFont.Location = New System.Drawing.Point(0, 0)
        Me.uxModifyFont.Name = "uxModifyFont"
        Me.uxModifyFont.Size = New System.Drawing.Size(103, 28)
        Me.uxModifyFont.TabIndex = 0
        Me.uxModifyFont.Text = "Modify font..."
        Me.uxModifyFont.UseVisualStyleBackColor = True
        '
        'uxOptionsLabel
        '
        Me.uxOptionsLabel.AutoSize = True
        Me.uxOptionsLabel.Location = New System.Drawing.Point(0, 0)
        Me.uxOptionsLabel.Name = "uxOptionsLabel"
        Me.uxOptionsLabel.Size = New System.Drawing.Size(112, 17)
        Me.uxOptionsLabel.TabIndex = 23
        Me.uxOptionsLabel.Text = "Header Options:"
        '
        'uxUseHeaderFooter
        '
        Me.uxUseHeaderFooter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.uxUseHeaderFooter.FormattingEnabled = True
        Me.uxUseHeaderFooter.Items.AddRange(New Object() {"No header for this section", "Use default header", "Use custom header defined below"})
        Me.uxUseHeaderFooter.Location = New System.Drawing.Point(0, 20)
        Me.uxUseHeaderFooter.Name = "uxUseHeaderFooter"
        Me.uxUseHeaderFooter.Size = New System.Drawing.Size(254, 24)
        Me.uxUseHeaderFooter.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Top
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 62)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.uxTextLeft)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(683, 52)
        Me.SplitContainer1.SplitterDistance = 165
        Me.SplitContainer1.TabIndex = 16
        '
        'uxTextLeft
        '
        Me.uxTextLeft.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.uxTextLeft.Font = New System.Drawing.Font("Arial", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uxTextLeft.Location = New System.Drawing.Point(0, 18)
        Me.uxTextLeft.Name = "uxTextLeft"
        Me.uxTextLeft.Size = New System.Drawing.Size(165, 34)
        Me.uxTextLeft.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.uxTextCenter)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.uxTextRight)
        Me.SplitContainer2.Size = New System.Drawing.Size(514, 52)
        Me.SplitContainer2.SplitterDistance = 357
        Me.SplitContainer2.TabIndex = 0
        '
        'uxTextCenter
        '
        Me.uxTextCenter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.uxTextCenter.Font = New System.Drawing.Font("Arial", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uxTextCenter.Location = New System.Drawing.Point(0, 18)
        Me.uxTextCenter.Name = "uxTextCenter"
        Me.uxTextCenter.Size = New System.Drawing.Size(357, 34)
        Me.uxTextCenter.TabIndex = 1
        Me.uxTextCenter.Text = "My Plan Title"
        Me.uxTextCenter.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.uxTextCenter.WordWrap = False
        '
        'uxTextRight
        '
        Me.uxTextRight.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.uxTextRight.Font = New System.Drawing.Font("Arial", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uxTextRight.Location = New System.Drawing.Point(0, 18)
        Me.uxTextRight.Name = "uxTextRight"
        Me.uxTextRight.Size = New System.Drawing.Size(153, 34)
        Me.uxTextRight.TabIndex = 1
        Me.uxTextRight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.uxInsertTime)
        Me.Panel2.Controls.Add(Me.uxInsertPageNumber)
        Me.Panel2.Controls.Add(Me.uxInsertDate)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 114)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(683, 44)
        Me.Panel2.TabIndex = 17
        '
        'HeadersFootersControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "HeadersFootersControl"
        Me.Size = New System.Drawing.Size(683, 197)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents uxInsertDate As System.Windows.Forms.Button
    Friend WithEvents uxInsertPageNumber As System.Windows.Forms.Button
    Friend WithEvents uxInsertTime As System.Windows.Forms.Button
    Friend WithEvents uxModifyFont As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents uxTextLeft As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents uxTextCenter As System.Windows.Forms.TextBox
    Friend WithEvents uxTextRight As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents uxUseHeaderFooter As System.Windows.Forms.ComboBox
    Friend WithEvents uxOptionsLabel As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents uxFontDescription As System.Windows.Forms.Label

End Class
