<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dashboard_SimplePAV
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.RadioButtonVariance = New System.Windows.Forms.RadioButton
        Me.RadioButtonActual = New System.Windows.Forms.RadioButton
        Me.RadioButtonPlanned = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.ChartDisplay = New Renvetro.Charts.CFX.Windows.Forms.ChartEditor
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LinkLabel1)
        Me.GroupBox2.Controls.Add(Me.RadioButtonVariance)
        Me.GroupBox2.Controls.Add(Me.RadioButtonActual)
        Me.GroupBox2.Controls.Add(Me.RadioButtonPlanned)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox2.Location = New System.Drawing.Point(0, 542)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(781, 55)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Control Panel"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(274, 22)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(55, 13)
        Me.LinkLabel1.TabIndex = 5
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Edit Table"
        '
        'RadioButtonVariance
        '
        Me.RadioButtonVariance.AutoSize = True
        Me.RadioButtonVariance.Location = New System.Drawing.Point(201, 20)
        Me.RadioButtonVariance.Name = "RadioButtonVariance"
        Me.RadioButtonVariance.Size = New System.Drawing.Size(67, 17)
        Me.RadioButtonVariance.TabIndex = 4
        Me.RadioButtonVariance.Text = "Variance"
        Me.RadioButtonVariance.UseVisualStyleBackColor = True
        '
        'RadioButtonActual
        '
        Me.RadioButtonActual.AutoSize = True
        Me.RadioButtonActual.Location = New System.Drawing.Point(135, 20)
        Me.RadioButtonActual.Name = "RadioButtonActual"
        Me.RadioButtonActual.Size = New System.Drawing.Size(60, 17)
        Me.RadioButtonActual.TabIndex = 3
        Me.RadioButtonActual.Text = "Actuals"
        Me.RadioButtonActual.UseVisualStyleBackColor = True
        '
        'RadioButtonPlanned
        '
        Me.RadioButtonPlanned.AutoSize = True
        Me.RadioButtonPlanned.Checked = True
        Me.RadioButtonPlanned.Location = New System.Drawing.Point(61, 20)
        Me.RadioButtonPlanned.Name = "RadioButtonPlanned"
        Me.RadioButtonPlanned.Size = New System.Drawing.Size(68, 17)
        Me.RadioButtonPlanned.TabIndex = 2
        Me.RadioButtonPlanned.TabStop = True
        Me.RadioButtonPlanned.Text = "The Plan"
        Me.RadioButtonPlanned.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Display:"
        '
        'ChartDisplay
        '
        Me.ChartDisplay.ChartColors = 1
        Me.ChartDisplay.ChartType = Renvetro.Charts.ChartTypeEnum.clusterbar
        Me.ChartDisplay.CurrencySymbol = "$"
        Me.ChartDisplay.Dimensions = Renvetro.Charts.ChartDimensionsEnum.three
        Me.ChartDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChartDisplay.ImageFormat = System.Drawing.Imaging.ImageFormat.Wmf
        Me.ChartDisplay.IsDirty = True
        Me.ChartDisplay.IsTitleVisible = True
        Me.ChartDisplay.LegendFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChartDisplay.Location = New System.Drawing.Point(0, 0)
        Me.ChartDisplay.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.ChartDisplay.Name = "ChartDisplay"
        Me.ChartDisplay.RangeDataSource = Nothing
        Me.ChartDisplay.Size = New System.Drawing.Size(781, 542)
        Me.ChartDisplay.SpreadsheetModel = Nothing
        Me.ChartDisplay.TabIndex = 4
        Me.ChartDisplay.Title = "Chart Title"
        Me.ChartDisplay.TitleFont = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChartDisplay.Use3D = True
        Me.ChartDisplay.UseCustomFormat = False
        Me.ChartDisplay.UseDataGrid = False
        Me.ChartDisplay.UseDataSeriesInRow = True
        Me.ChartDisplay.UseLegend = True
        Me.ChartDisplay.UseStacking = False
        Me.ChartDisplay.XLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChartDisplay.YFormat = Nothing
        Me.ChartDisplay.YLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Dashboard_SimplePAV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ChartDisplay)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "Dashboard_SimplePAV"
        Me.Size = New System.Drawing.Size(781, 597)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonVariance As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonActual As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPlanned As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel

    Friend WithEvents ChartDisplay As Renvetro.Charts.CFX.Windows.Forms.ChartEditor
End Class
