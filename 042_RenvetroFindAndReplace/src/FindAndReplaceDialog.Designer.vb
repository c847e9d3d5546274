<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindAndReplaceDialog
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Find_Button = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.uxFind = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.uxReplaceWith = New System.Windows.Forms.TextBox()
        Me.uxCurrentItemOnly = New System.Windows.Forms.CheckBox()
        Me.uxMatchCase = New System.Windows.Forms.CheckBox()
        Me.uxWholeWordsonly = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.23923!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.76077!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 101.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 98.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Button2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Find_Button, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(4, 8)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(419, 36)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button2.Enabled = False
        Me.Button2.Location = New System.Drawing.Point(114, 4)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(101, 28)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Replace &All"
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(10, 4)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(89, 28)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "&Replace"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(325, 4)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(89, 28)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'Find_Button
        '
        Me.Find_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Find_Button.Enabled = False
        Me.Find_Button.Location = New System.Drawing.Point(225, 4)
        Me.Find_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.Find_Button.Name = "Find_Button"
        Me.Find_Button.Size = New System.Drawing.Size(89, 28)
        Me.Find_Button.TabIndex = 0
        Me.Find_Button.Text = "&Find Next"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 180)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(435, 53)
        Me.Panel1.TabIndex = 1
        '
        'uxFind
        '
        Me.uxFind.Location = New System.Drawing.Point(123, 18)
        Me.uxFind.Name = "uxFind"
        Me.uxFind.Size = New System.Drawing.Size(253, 22)
        Me.uxFind.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 17)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Find what:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 17)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Replace with:"
        '
        'uxReplaceWith
        '
        Me.uxReplaceWith.Location = New System.Drawing.Point(123, 55)
        Me.uxReplaceWith.Name = "uxReplaceWith"
        Me.uxReplaceWith.Size = New System.Drawing.Size(253, 22)
        Me.uxReplaceWith.TabIndex = 1
        '
        'uxCurrentItemOnly
        '
        Me.uxCurrentItemOnly.AutoSize = True
        Me.uxCurrentItemOnly.Location = New System.Drawing.Point(123, 93)
        Me.uxCurrentItemOnly.Name = "uxCurrentItemOnly"
        Me.uxCurrentItemOnly.Size = New System.Drawing.Size(141, 21)
        Me.uxCurrentItemOnly.TabIndex = 2
        Me.uxCurrentItemOnly.Text = "Current topic only"
        Me.uxCurrentItemOnly.UseVisualStyleBackColor = True
        '
        'uxMatchCase
        '
        Me.uxMatchCase.AutoSize = True
        Me.uxMatchCase.Location = New System.Drawing.Point(123, 120)
        Me.uxMatchCase.Name = "uxMatchCase"
        Me.uxMatchCase.Size = New System.Drawing.Size(102, 21)
        Me.uxMatchCase.TabIndex = 3
        Me.uxMatchCase.Text = "Match case"
        Me.uxMatchCase.UseVisualStyleBackColor = True
        '
        'uxWholeWordsonly
        '
        Me.uxWholeWordsonly.AutoSize = True
        Me.uxWholeWordsonly.Location = New System.Drawing.Point(123, 147)
        Me.uxWholeWordsonly.Name = "uxWholeWordsonly"
        Me.uxWholeWordsonly.Size = New System.Drawing.Size(168, 21)
        Me.uxWholeWordsonly.TabIndex = 4
        Me.uxWholeWordsonly.Text = "Find whole words only"
        Me.uxWholeWordsonly.UseVisualStyleBackColor = True
        '
        'FindAndReplaceDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(435, 233)
        Me.Controls.Add(Me.uxWholeWordsonly)
        Me.Controls.Add(Me.uxMatchCase)
        Me.Controls.Add(Me.uxCurrentItemOnly)
        Me.Controls.Add(Me.uxReplaceWith)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.uxFind)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FindAndReplaceDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find and Replace"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Find_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents uxFind As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents uxReplaceWith As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents uxCurrentItemOnly As System.Windows.Forms.CheckBox
    Friend WithEvents uxMatchCase As System.Windows.Forms.CheckBox
    Friend WithEvents uxWholeWordsonly As System.Windows.Forms.CheckBox

End Class
