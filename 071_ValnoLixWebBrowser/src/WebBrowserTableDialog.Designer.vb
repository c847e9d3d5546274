<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebBrowserTableDialog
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.uxWidth = New System.Windows.Forms.NumericUpDown
        Me.uxCellSpacing = New System.Windows.Forms.NumericUpDown
        Me.uxCellPadding = New System.Windows.Forms.NumericUpDown
        Me.uxBorderSize = New System.Windows.Forms.NumericUpDown
        Me.uxWidthUnits = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.uxAlignment = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.uxColumns = New System.Windows.Forms.NumericUpDown
        Me.uxRows = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.uxWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uxCellSpacing, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uxCellPadding, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uxBorderSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.uxColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uxRows, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(263, 3)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(195, 36)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(4, 4)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(89, 28)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(101, 4)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(89, 28)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 250)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(471, 52)
        Me.Panel1.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox2)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel2.Size = New System.Drawing.Size(471, 250)
        Me.Panel2.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.uxWidth)
        Me.GroupBox2.Controls.Add(Me.uxCellSpacing)
        Me.GroupBox2.Controls.Add(Me.uxCellPadding)
        Me.GroupBox2.Controls.Add(Me.uxBorderSize)
        Me.GroupBox2.Controls.Add(Me.uxWidthUnits)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.uxAlignment)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(10, 82)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(451, 158)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Layout"
        '
        'uxWidth
        '
        Me.uxWidth.Location = New System.Drawing.Point(346, 58)
        Me.uxWidth.Name = "uxWidth"
        Me.uxWidth.Size = New System.Drawing.Size(50, 22)
        Me.uxWidth.TabIndex = 24
        Me.uxWidth.Value = New Decimal(New Integer() {75, 0, 0, 0})
        '
        'uxCellSpacing
        '
        Me.uxCellSpacing.Location = New System.Drawing.Point(124, 114)
        Me.uxCellSpacing.Maximum = New Decimal(New Integer() {254, 0, 0, 0})
        Me.uxCellSpacing.Name = "uxCellSpacing"
        Me.uxCellSpacing.Size = New System.Drawing.Size(50, 22)
        Me.uxCellSpacing.TabIndex = 23
        Me.uxCellSpacing.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'uxCellPadding
        '
        Me.uxCellPadding.Location = New System.Drawing.Point(124, 86)
        Me.uxCellPadding.Maximum = New Decimal(New Integer() {254, 0, 0, 0})
        Me.uxCellPadding.Name = "uxCellPadding"
        Me.uxCellPadding.Size = New System.Drawing.Size(50, 22)
        Me.uxCellPadding.TabIndex = 22
        Me.uxCellPadding.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'uxBorderSize
        '
        Me.uxBorderSize.Location = New System.Drawing.Point(124, 58)
        Me.uxBorderSize.Maximum = New Decimal(New Integer() {254, 0, 0, 0})
        Me.uxBorderSize.Name = "uxBorderSize"
        Me.uxBorderSize.Size = New System.Drawing.Size(50, 22)
        Me.uxBorderSize.TabIndex = 21
        Me.uxBorderSize.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'uxWidthUnits
        '
        Me.uxWidthUnits.FormattingEnabled = True
        Me.uxWidthUnits.Items.AddRange(New Object() {"Pixels", "Percent"})
        Me.uxWidthUnits.Location = New System.Drawing.Point(346, 27)
        Me.uxWidthUnits.Name = "uxWidthUnits"
        Me.uxWidthUnits.Size = New System.Drawing.Size(92, 24)
        Me.uxWidthUnits.TabIndex = 20
        Me.uxWidthUnits.Text = "Percent"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(258, 27)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(82, 17)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Width units:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(258, 58)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 17)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Width:"
        '
        'uxAlignment
        '
        Me.uxAlignment.FormattingEnabled = True
        Me.uxAlignment.Items.AddRange(New Object() {"Default", "Left", "Center", "Right"})
        Me.uxAlignment.Location = New System.Drawing.Point(124, 27)
        Me.uxAlignment.Name = "uxAlignment"
        Me.uxAlignment.Size = New System.Drawing.Size(95, 24)
        Me.uxAlignment.TabIndex = 15
        Me.uxAlignment.Text = "Default"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 114)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(90, 17)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Cell Spacing:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 86)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 17)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Cell Pa&dding:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 58)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 17)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "&Border size:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(74, 17)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "&Alignment:"
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(10, 69)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(451, 13)
        Me.Panel3.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.uxColumns)
        Me.GroupBox1.Controls.Add(Me.uxRows)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(451, 59)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Size"
        '
        'uxColumns
        '
        Me.uxColumns.Location = New System.Drawing.Point(225, 26)
        Me.uxColumns.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uxColumns.Name = "uxColumns"
        Me.uxColumns.Size = New System.Drawing.Size(50, 22)
        Me.uxColumns.TabIndex = 7
        Me.uxColumns.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'uxRows
        '
        Me.uxRows.Location = New System.Drawing.Point(67, 26)
        Me.uxRows.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uxRows.Name = "uxRows"
        Me.uxRows.Size = New System.Drawing.Size(50, 22)
        Me.uxRows.TabIndex = 5
        Me.uxRows.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(153, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 17)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "&Columns:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 17)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "&Rows:"
        '
        'WebBrowserTableDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(471, 302)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WebBrowserTableDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Insert Text Table"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.uxWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uxCellSpacing, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uxCellPadding, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uxBorderSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.uxColumns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uxRows, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents uxAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents uxWidthUnits As System.Windows.Forms.ComboBox
    Friend WithEvents uxWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents uxCellSpacing As System.Windows.Forms.NumericUpDown
    Friend WithEvents uxCellPadding As System.Windows.Forms.NumericUpDown
    Friend WithEvents uxBorderSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents uxColumns As System.Windows.Forms.NumericUpDown
    Friend WithEvents uxRows As System.Windows.Forms.NumericUpDown

End Class
