<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NodeSelector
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
        Me.components = New System.ComponentModel.Container()
        Me.SimpleOutline = New Renvetro.Outline.SimpleOutline()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.RadioButtonAllItems = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSelectedItems = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'SimpleOutline
        '
        Me.SimpleOutline.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimpleOutline.CheckBoxes = True
        Me.SimpleOutline.Enabled = False
        Me.SimpleOutline.HotTracking = True
        Me.SimpleOutline.ImageIndex = 0
        Me.SimpleOutline.ImageList = Me.ImageList
        Me.SimpleOutline.Location = New System.Drawing.Point(3, 49)
        Me.SimpleOutline.Name = "SimpleOutline"
        Me.SimpleOutline.SelectedImageIndex = 0
        Me.SimpleOutline.Size = New System.Drawing.Size(410, 319)
        Me.SimpleOutline.TabIndex = 0
        '
        'ImageList
        '
        Me.ImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'RadioButtonAllItems
        '
        Me.RadioButtonAllItems.AutoSize = True
        Me.RadioButtonAllItems.Checked = True
        Me.RadioButtonAllItems.Location = New System.Drawing.Point(3, 3)
        Me.RadioButtonAllItems.Name = "RadioButtonAllItems"
        Me.RadioButtonAllItems.Size = New System.Drawing.Size(95, 17)
        Me.RadioButtonAllItems.TabIndex = 1
        Me.RadioButtonAllItems.TabStop = True
        Me.RadioButtonAllItems.Text = "Export all items"
        Me.RadioButtonAllItems.UseVisualStyleBackColor = True
        '
        'RadioButtonSelectedItems
        '
        Me.RadioButtonSelectedItems.AutoSize = True
        Me.RadioButtonSelectedItems.Location = New System.Drawing.Point(3, 26)
        Me.RadioButtonSelectedItems.Name = "RadioButtonSelectedItems"
        Me.RadioButtonSelectedItems.Size = New System.Drawing.Size(150, 17)
        Me.RadioButtonSelectedItems.TabIndex = 2
        Me.RadioButtonSelectedItems.TabStop = True
        Me.RadioButtonSelectedItems.Text = "Export only selected items:"
        Me.RadioButtonSelectedItems.UseVisualStyleBackColor = True
        '
        'NodeSelector
        '
        Me.Controls.Add(Me.RadioButtonSelectedItems)
        Me.Controls.Add(Me.RadioButtonAllItems)
        Me.Controls.Add(Me.SimpleOutline)
        Me.Name = "NodeSelector"
        Me.Size = New System.Drawing.Size(416, 371)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RadioButtonAllItems As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSelectedItems As System.Windows.Forms.RadioButton
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Public WithEvents SimpleOutline As Renvetro.Outline.SimpleOutline

End Class
