<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class MarginsControl
    Inherits System.Windows.Forms.UserControl

    'UserControl ñåðãè íàçíà÷åíèÿ1ïåÄèñïîñåð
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

    'Äîñòóï ûé ê êîìïîíåíòàì ----------------------- äåñèãíåðà Windows Forms1
    Private components As System.ComponentModel.IContainer

    'ÏÐÈÌÅ×ÀÍÈÅ.  Ñëåäóþùàÿ ïðîöåäóðà èñïîëüçóåòñÿ ------------------- äåñèãíåðîì Windows Forms1
    'Íåîáõîäèìî åå èçìåíèòü, èñïîëüçóÿ äåñèãíåð Windows Form1.  
    'Íå èçìåíÿéòå ñ ïîìîùüþ ðåäàêòîðà êîäà.1
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.uxMarginTop = New System.Windows.Forms.TextBox
        Me.DescTop = New System.Windows.Forms.Label
        Me.DescBottom = New System.Windows.Forms.Label
        Me.uxMarginBottom = New System.Windows.Forms.TextBox
        Me.DescLeft = New System.Windows.Forms.Label
        Me.uxMarginLeft = New System.Windows.Forms.TextBox
        Me.DescRight = New System.Windows.Forms.Label
        Me.uxMarginRight = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.uxContentIndent = New System.Windows.Forms.TextBox
        Me.DescContentIndent = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'uxMarginTop
        '
        Me.uxMarginTop.Location = New System.Drawing.Point(66, 29)
        Me.uxMarginTop.Name = "uxMarginTop"
        Me.uxMarginTop.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.uxMarginTop.Size = New System.Drawing.Size(62, 22)
        Me.uxMarginTop.TabIndex = 0
        Me.uxMarginTop.Text = "1.00"
        '
        'DescTop
        '
        Me.DescTop.AutoSize = True
        Me.DescTop.Location = New System.Drawing.Point(1, 29)
        Me.DescTop.Name = "DescTop"
        Me.DescTop.Size = New System.Drawing.Size(37, 17)
        Me.DescTop.TabIndex = 1
        Me.DescTop.Text = "Top:"
        '
        'DescBottom
        '
        Me.DescBottom.AutoSize = True
        Me.DescBottom.Location = New System.Drawing.Point(1, 66)
        Me.DescBottom.Name = "DescBottom"
        Me.DescBottom.Size = New System.Drawing.Size(56, 17)
        Me.DescBottom.TabIndex = 3
        Me.DescBottom.Text = "Bottom:"
        '
        'uxMarginBottom
        '
        Me.uxMarginBottom.Location = New System.Drawing.Point(66, 66)
        Me.uxMarginBottom.Name = "uxMarginBottom"
        Me.uxMarginBottom.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.uxMarginBottom.Size = New System.Drawing.Size(62, 22)
        Me.uxMarginBottom.TabIndex = 2
        Me.uxMarginBottom.Text = "0.50"
        '
        'DescLeft
        '
        Me.DescLeft.AutoSize = True
        Me.DescLeft.Location = New System.Drawing.Point(1, 103)
        Me.DescLeft.Name = "DescLeft"
        Me.DescLeft.Size = New System.Drawing.Size(36, 17)
        Me.DescLeft.TabIndex = 5
        Me.DescLeft.Text = "Left:"
        '
        'uxMarginLeft
        '
        Me.uxMarginLeft.Location = New System.Drawing.Point(66, 103)
        Me.uxMarginLeft.Name = "uxMarginLeft"
        Me.uxMarginLeft.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.uxMarginLeft.Size = New System.Drawing.Size(62, 22)
        Me.uxMarginLeft.TabIndex = 4
        Me.uxMarginLeft.Text = "1.00"
        '
        'DescRight
        '
        Me.DescRight.AutoSize = True
        Me.DescRight.Location = New System.Drawing.Point(1, 142)
        Me.DescRight.Name = "DescRight"
        Me.DescRight.Size = New System.Drawing.Size(45, 17)
        Me.DescRight.TabIndex = 7
        Me.DescRight.Text = "Right:"
        '
        'uxMarginRight
        '
        Me.uxMarginRight.Location = New System.Drawing.Point(66, 142)
        Me.uxMarginRight.Name = "uxMarginRight"
        Me.uxMarginRight.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.uxMarginRight.Size = New System.Drawing.Size(62, 22)
        Me.uxMarginRight.TabIndex = 6
        Me.uxMarginRight.Text = "1.00"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 17)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "(Margins in inches)"
        '
        'uxContentIndent
        '
        Me.uxContentIndent.Location = New System.Drawing.Point(288, 103)
        Me.uxContentIndent.Name = "uxContentIndent"
        Me.uxContentIndent.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.uxContentIndent.Size = New System.Drawing.Size(62, 22)
        Me.uxContentIndent.TabIndex = 9
        Me.uxContentIndent.Text = "1.00"
        '
        'DescContentIndent
        '
        Me.DescContentIndent.Location = New System.Drawing.Point(166, 95)
        Me.DescContentIndent.Name = "DescContentIndent"
        Me.DescContentIndent.Size = New System.Drawing.Size(116, 66)
        Me.DescContentIndent.TabIndex = 10
        Me.DescContentIndent.Text = "Content indent from left margin:"
        '
        'MarginsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.DescContentIndent)
        Me.Controls.Add(Me.uxContentIndent)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DescRight)
        Me.Controls.Add(Me.uxMarginRight)
        Me.Controls.Add(Me.DescLeft)
        Me.Controls.Add(Me.uxMarginLeft)
        Me.Controls.Add(Me.DescBottom)
        Me.Controls.Add(Me.uxMarginBottom)
        Me.Controls.Add(Me.DescTop)
        Me.Controls.Add(Me.uxMarginTop)
        Me.Name = "MarginsControl"
        Me.Size = New System.Drawing.Size(373, 199)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents uxMarginTop As System.Windows.Forms.TextBox
    Friend WithEvents DescTop As System.Windows.Forms.Label
    Friend WithEvents DescBottom As System.Windows.Forms.Label
    Friend WithEvents uxMarginBottom As System.Windows.Forms.TextBox
    Friend WithEvents DescLeft As System.Windows.Forms.Label
    Friend WithEvents uxMarginLeft As System.Windows.Forms.TextBox
    Friend WithEvents DescRight As System.Windows.Forms.Label
    Friend WithEvents uxMarginRight As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents uxContentIndent As System.Windows.Forms.TextBox
    Friend WithEvents DescContentIndent As System.Windows.Forms.Label

End Class
