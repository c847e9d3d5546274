<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AllItems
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AllItems))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Everything = New Renvetro.Outline.AllItemsAllTypes()
        Me.ToolStrip = New System.Windows.Forms.ToolStrip()
        Me.OutlineToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.PreviewToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.RenameToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.RemoveToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.PropertiesToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.NotesToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.Panel1.SuspendLayout()
        Me.ToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Everything)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(418, 436)
        Me.Panel1.TabIndex = 0
        '
        'Everything
        '
        Me.Everything.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Everything.Location = New System.Drawing.Point(0, 0)
        Me.Everything.Name = "Everything"
        Me.Everything.Size = New System.Drawing.Size(418, 436)
        Me.Everything.TabIndex = 1
        '
        'ToolStrip
        '
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OutlineToolStripComboBox, Me.ToolStripSeparator1, Me.PrintToolStripButton, Me.PreviewToolStripButton, Me.ToolStripSeparator4, Me.RenameToolStripButton, Me.RemoveToolStripButton, Me.ToolStripSeparator5, Me.PropertiesToolStripButton, Me.NotesToolStripButton})
        Me.ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.Size = New System.Drawing.Size(418, 25)
        Me.ToolStrip.TabIndex = 2
        Me.ToolStrip.Text = "ToolStrip1"
        '
        'OutlineToolStripComboBox
        '
        Me.OutlineToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OutlineToolStripComboBox.Name = "OutlineToolStripComboBox"
        Me.OutlineToolStripComboBox.Size = New System.Drawing.Size(121, 25)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'PrintToolStripButton
        '
        Me.PrintToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrintToolStripButton.Image = CType(resources.GetObject("PrintToolStripButton.Image"), System.Drawing.Image)
        Me.PrintToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintToolStripButton.Name = "PrintToolStripButton"
        Me.PrintToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PrintToolStripButton.Text = "ToolStripButton1"
        Me.PrintToolStripButton.ToolTipText = "Print"
        '
        'PreviewToolStripButton
        '
        Me.PreviewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PreviewToolStripButton.Image = CType(resources.GetObject("PreviewToolStripButton.Image"), System.Drawing.Image)
        Me.PreviewToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PreviewToolStripButton.Name = "PreviewToolStripButton"
        Me.PreviewToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PreviewToolStripButton.Text = "ToolStripButton1"
        Me.PreviewToolStripButton.ToolTipText = "Print Preview"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'RenameToolStripButton
        '
        Me.RenameToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RenameToolStripButton.Image = CType(resources.GetObject("RenameToolStripButton.Image"), System.Drawing.Image)
        Me.RenameToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RenameToolStripButton.Name = "RenameToolStripButton"
        Me.RenameToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.RenameToolStripButton.Text = "ToolStripButton2"
        Me.RenameToolStripButton.ToolTipText = "Rename"
        '
        'RemoveToolStripButton
        '
        Me.RemoveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RemoveToolStripButton.Image = CType(resources.GetObject("RemoveToolStripButton.Image"), System.Drawing.Image)
        Me.RemoveToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveToolStripButton.Name = "RemoveToolStripButton"
        Me.RemoveToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.RemoveToolStripButton.Text = "ToolStripButton1"
        Me.RemoveToolStripButton.ToolTipText = "Remove"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'PropertiesToolStripButton
        '
        Me.PropertiesToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PropertiesToolStripButton.Image = CType(resources.GetObject("PropertiesToolStripButton.Image"), System.Drawing.Image)
        Me.PropertiesToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PropertiesToolStripButton.Name = "PropertiesToolStripButton"
        Me.PropertiesToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PropertiesToolStripButton.Text = "ToolStripButton2"
        Me.PropertiesToolStripButton.ToolTipText = "Properties"
        '
        'NotesToolStripButton
        '
        Me.NotesToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NotesToolStripButton.Image = CType(resources.GetObject("NotesToolStripButton.Image"), System.Drawing.Image)
        Me.NotesToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NotesToolStripButton.Name = "NotesToolStripButton"
        Me.NotesToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.NotesToolStripButton.Text = "ToolStripButton2"
        Me.NotesToolStripButton.ToolTipText = "Notes"
        '
        'AllItems
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolStrip)
        Me.Name = "AllItems"
        Me.Size = New System.Drawing.Size(418, 461)
        Me.Panel1.ResumeLayout(False)
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents Everything As Outline.AllItemsAllTypes
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents OutlineToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrintToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PreviewToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RenameToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RemoveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PropertiesToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents NotesToolStripButton As System.Windows.Forms.ToolStripButton

End Class
