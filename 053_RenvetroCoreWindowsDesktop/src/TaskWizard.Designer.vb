<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskWizard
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskWizard))
        Me.Treeview1 = New Renvetro.GUI.VistaTreeview
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Header = New DevComponents.DotNetBar.ExpandablePanel
        Me.ProgressBar = New DevComponents.DotNetBar.Controls.ProgressBarX
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'Treeview1
        '
        Me.Treeview1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Treeview1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Treeview1.HideSelection = False
        Me.Treeview1.HotTracking = True
        Me.Treeview1.Location = New System.Drawing.Point(0, 26)
        Me.Treeview1.Name = "Treeview1"
        Me.Treeview1.ShowLines = False
        Me.Treeview1.ShowPlusMinus = False
        Me.Treeview1.ShowRootLines = False
        Me.Treeview1.Size = New System.Drawing.Size(250, 187)
        Me.Treeview1.StateImageList = Me.ImageList2
        Me.Treeview1.TabIndex = 2
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "blank.png")
        Me.ImageList2.Images.SetKeyName(1, "NotStarted.png")
        Me.ImageList2.Images.SetKeyName(2, "InProgress.png")
        Me.ImageList2.Images.SetKeyName(3, "Complete.png")
        '
        'Header
        '
        Me.Header.CanvasColor = System.Drawing.SystemColors.Control
        Me.Header.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Header.Dock = System.Windows.Forms.DockStyle.Top
        Me.Header.ExpandButtonVisible = False
        Me.Header.Expanded = False
        Me.Header.ExpandedBounds = New System.Drawing.Rectangle(17, 359, 258, 79)
        Me.Header.Location = New System.Drawing.Point(0, 0)
        Me.Header.Name = "Header"
        Me.Header.Size = New System.Drawing.Size(250, 26)
        Me.Header.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.Header.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.Header.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.Header.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.Header.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.Header.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.Header.Style.GradientAngle = 90
        Me.Header.TabIndex = 3
        Me.Header.TitleStyle.Alignment = System.Drawing.StringAlignment.Center
        Me.Header.TitleStyle.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.Header.TitleStyle.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.Header.TitleStyle.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
        Me.Header.TitleStyle.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.Header.TitleStyle.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.Header.TitleStyle.GradientAngle = 90
        Me.Header.TitleText = "Tasks"
        '
        'ProgressBar
        '
        Me.ProgressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProgressBar.Location = New System.Drawing.Point(0, 216)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(250, 34)
        Me.ProgressBar.TabIndex = 4
        Me.ProgressBar.TextVisible = True
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 213)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(250, 3)
        Me.Panel1.TabIndex = 5
        '
        'TaskWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Treeview1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Header)
        Me.Controls.Add(Me.ProgressBar)
        Me.Name = "TaskWizard"
        Me.Size = New System.Drawing.Size(250, 250)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Treeview1 As Renvetro.GUI.VistaTreeview
    Friend WithEvents Header As DevComponents.DotNetBar.ExpandablePanel
    Friend WithEvents ProgressBar As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
End Class
