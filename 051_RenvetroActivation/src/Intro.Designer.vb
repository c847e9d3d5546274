<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Intro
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
        Me.LabelHeader = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RadioChooser = New Renvetro.Views.Common.RadioChooser()
        Me.SuspendLayout()
        '
        'LabelHeader
        '
        Me.LabelHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelHeader.Location = New System.Drawing.Point(0, 0)
        Me.LabelHeader.Margin = New System.Windows.Forms.Padding(0)
        Me.LabelHeader.Name = "LabelHeader"
        Me.LabelHeader.Size = New System.Drawing.Size(448, 34)
        Me.LabelHeader.TabIndex = 0
        Me.LabelHeader.Text = "You have not yet activated your copy of #ProductName#. This software will run #Gr" & _
            "acePeriod# more times before you will be required to activate it." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 34)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(448, 22)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Would you like to activate through the Internet or by other means?" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'RadioChooser
        '
        Me.RadioChooser.Dock = System.Windows.Forms.DockStyle.Top
        Me.RadioChooser.Location = New System.Drawing.Point(0, 56)
        Me.RadioChooser.Name = "RadioChooser"
        Me.RadioChooser.Size = New System.Drawing.Size(448, 30)
        Me.RadioChooser.TabIndex = 6
        Me.RadioChooser.Value = Nothing
        '
        'Intro
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RadioChooser)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelHeader)
        Me.Name = "Intro"
        Me.Size = New System.Drawing.Size(448, 364)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelHeader As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RadioChooser As Renvetro.Views.Common.RadioChooser

End Class
