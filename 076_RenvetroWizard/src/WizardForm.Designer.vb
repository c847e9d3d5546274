<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WizardForm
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
        Me.components = New System.ComponentModel.Container
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Treeview1 = New Renvetro.GUI.VistaTreeview
        Me.StateImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.WizardView = New Renvetro.Wizard.WizardView
        Me.StepTitle = New Renvetro.Wizard.StepTitle
        Me.WizardNavigator = New Renvetro.Wizard.WizardNavigator
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(15, 41)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(6)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Treeview1)
        Me.SplitContainer1.Panel1Collapsed = True
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.WizardView)
        Me.SplitContainer1.Size = New System.Drawing.Size(664, 279)
        Me.SplitContainer1.SplitterDistance = 175
        Me.SplitContainer1.TabIndex = 3
        '
        'Treeview1
        '
        Me.Treeview1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Treeview1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Treeview1.HideSelection = False
        Me.Treeview1.HotTracking = True
        Me.Treeview1.Location = New System.Drawing.Point(0, 0)
        Me.Treeview1.Name = "Treeview1"
        Me.Treeview1.ShowLines = False
        Me.Treeview1.ShowPlusMinus = False
        Me.Treeview1.ShowRootLines = False
        Me.Treeview1.Size = New System.Drawing.Size(175, 100)
        Me.Treeview1.StateImageList = Me.StateImageList
        Me.Treeview1.TabIndex = 0
        '
        'StateImageList
        '
        Me.StateImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.StateImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.StateImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'WizardView
        '
        Me.WizardView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardView.Location = New System.Drawing.Point(0, 0)
        Me.WizardView.Margin = New System.Windows.Forms.Padding(4)
        Me.WizardView.Name = "WizardView"
        Me.WizardView.Navigator = Nothing
        Me.WizardView.Size = New System.Drawing.Size(664, 279)
        Me.WizardView.TabIndex = 1
        '
        'StepTitle
        '
        Me.StepTitle.Location = New System.Drawing.Point(10, 15)
        Me.StepTitle.Margin = New System.Windows.Forms.Padding(4)
        Me.StepTitle.Name = "StepTitle"
        Me.StepTitle.OutlineItems = Nothing
        Me.StepTitle.ShowProgress = True
        Me.StepTitle.Size = New System.Drawing.Size(669, 26)
        Me.StepTitle.TabIndex = 4
        '
        'WizardNavigator
        '
        Me.WizardNavigator.AllowClose = True
        Me.WizardNavigator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardNavigator.Cancel = False
        Me.WizardNavigator.Location = New System.Drawing.Point(15, 332)
        Me.WizardNavigator.Margin = New System.Windows.Forms.Padding(6)
        Me.WizardNavigator.Name = "WizardNavigator"
        Me.WizardNavigator.Size = New System.Drawing.Size(664, 28)
        Me.WizardNavigator.TabIndex = 1
        '
        'WizardForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(694, 375)
        Me.Controls.Add(Me.StepTitle)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.WizardNavigator)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WizardForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WizardForm"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Treeview1 As Renvetro.GUI.VistaTreeview
    Friend WithEvents WizardView As WizardView
    Public WithEvents StateImageList As System.Windows.Forms.ImageList
    Friend WithEvents StepTitle As StepTitle
    Public WithEvents WizardNavigator As WizardNavigator

End Class
