<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListWizard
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.WizardView = New Renvetro.Wizard.WizardView()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.WizardOutline = New Renvetro.Wizard.WizardOutline()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.WizardView)
        Me.GroupBox1.Controls.Add(Me.LinkLabel1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(0, 212)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(12)
        Me.GroupBox1.Size = New System.Drawing.Size(596, 400)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Change Selected Setting"
        '
        'WizardView
        '
        Me.WizardView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardView.Location = New System.Drawing.Point(12, 25)
        Me.WizardView.Margin = New System.Windows.Forms.Padding(6)
        Me.WizardView.Name = "WizardView"
        Me.WizardView.Navigator = Nothing
        Me.WizardView.Size = New System.Drawing.Size(572, 341)
        Me.WizardView.TabIndex = 1
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LinkLabel1.Location = New System.Drawing.Point(12, 366)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Padding = New System.Windows.Forms.Padding(3)
        Me.LinkLabel1.Size = New System.Drawing.Size(572, 22)
        Me.LinkLabel1.TabIndex = 2
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Setting Detail"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LinkLabel1.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 200)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(596, 12)
        Me.Panel1.TabIndex = 4
        '
        'WizardOutline
        '
        Me.WizardOutline.AutoHeight = True
        Me.WizardOutline.Dock = System.Windows.Forms.DockStyle.Top
        Me.WizardOutline.Location = New System.Drawing.Point(0, 0)
        Me.WizardOutline.MinimumSize = New System.Drawing.Size(0, 50)
        Me.WizardOutline.Name = "WizardOutline"
        Me.WizardOutline.ShowCheckBoxes = False
        Me.WizardOutline.Size = New System.Drawing.Size(596, 200)
        Me.WizardOutline.TabIndex = 2
        '
        'ListWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.WizardOutline)
        Me.Name = "ListWizard"
        Me.Size = New System.Drawing.Size(596, 650)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents WizardOutline As WizardOutline
    Friend WithEvents WizardView As WizardView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel

End Class
