<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dashboard_Main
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Chart1 = New Renvetro.Charts.CFX.Windows.Forms.ChartEditor
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.Chart2 = New Renvetro.Charts.CFX.Windows.Forms.ChartEditor
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel
        Me.Chart3 = New Renvetro.Charts.CFX.Windows.Forms.ChartEditor
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.LinkLabel3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Chart3)
        Me.SplitContainer1.Size = New System.Drawing.Size(550, 486)
        Me.SplitContainer1.SplitterDistance = 267
        Me.SplitContainer1.TabIndex = 2
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.LinkLabel1)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Chart1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.LinkLabel2)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Chart2)
        Me.SplitContainer2.Size = New System.Drawing.Size(550, 267)
        Me.SplitContainer2.SplitterDistance = 273
        Me.SplitContainer2.TabIndex = 1
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(233, 4)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Padding = New System.Windows.Forms.Padding(0, 0, 9, 0)
        Me.LinkLabel1.Size = New System.Drawing.Size(40, 13)
        Me.LinkLabel1.TabIndex = 3
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "More"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Chart1
        '
        Me.Chart1.ChartColors = 1
        Me.Chart1.ChartType = Renvetro.Charts.ChartTypeEnum.clusterbar
        Me.Chart1.CurrencySymbol = "$"
        Me.Chart1.CustomToolbarIsVisible = False
        Me.Chart1.Dimensions = Renvetro.Charts.ChartDimensionsEnum.two
        Me.Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart1.ImageFormat = System.Drawing.Imaging.ImageFormat.Wmf
        Me.Chart1.IsDirty = True
        Me.Chart1.IsTitleVisible = True
        Me.Chart1.LegendFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chart1.Location = New System.Drawing.Point(0, 0)
        Me.Chart1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Padding = New System.Windows.Forms.Padding(6, 6, 0, 6)
        Me.Chart1.RangeDataSource = Nothing
        Me.Chart1.Size = New System.Drawing.Size(273, 267)
        Me.Chart1.SpreadsheetModel = Nothing
        Me.Chart1.TabIndex = 5
        Me.Chart1.Title = "Chart Title"
        Me.Chart1.TitleFont = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chart1.Use3D = True
        Me.Chart1.UseCustomFormat = False
        Me.Chart1.UseDataGrid = False
        Me.Chart1.UseDataSeriesInRow = True
        Me.Chart1.UseLegend = True
        Me.Chart1.UseStacking = False
        Me.Chart1.XLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chart1.YFormat = Nothing
        Me.Chart1.YLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(233, 4)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Padding = New System.Windows.Forms.Padding(0, 0, 9, 0)
        Me.LinkLabel2.Size = New System.Drawing.Size(40, 13)
        Me.LinkLabel2.TabIndex = 4
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "More"
        Me.LinkLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Chart2
        '
        Me.Chart2.ChartColors = 1
        Me.Chart2.ChartType = Renvetro.Charts.ChartTypeEnum.clusterbar
        Me.Chart2.CurrencySymbol = "$"
        Me.Chart2.CustomToolbarIsVisible = False
        Me.Chart2.Dimensions = Renvetro.Charts.ChartDimensionsEnum.two
        Me.Chart2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart2.ImageFormat = System.Drawing.Imaging.ImageFormat.Wmf
        Me.Chart2.IsDirty = True
        Me.Chart2.IsTitleVisible = True
        Me.Chart2.LegendFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chart2.Location = New System.Drawing.Point(0, 0)
        Me.Chart2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Chart2.Name = "Chart2"
        Me.Chart2.Padding = New System.Windows.Forms.Padding(6, 6, 0, 6)
        Me.Chart2.RangeDataSource = Nothing
        Me.Chart2.Size = New System.Drawing.Size(273, 267)
        Me.Chart2.SpreadsheetModel = Nothing
        Me.Chart2.TabIndex = 5
        Me.Chart2.Title = "Chart Title"
        Me.Chart2.TitleFont = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chart2.Use3D = True
        Me.Chart2.UseCustomFormat = False
        Me.Chart2.UseDataGrid = False
        Me.Chart2.UseDataSeriesInRow = True
        Me.Chart2.UseLegend = True
        Me.Chart2.UseStacking = False
        Me.Chart2.XLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chart2.YFormat = Nothing
        Me.Chart2.YLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'LinkLabel3
        '
        Me.LinkLabel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.Location = New System.Drawing.Point(510, 4)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Padding = New System.Windows.Forms.Padding(0, 0, 9, 0)
        Me.LinkLabel3.Size = New System.Drawing.Size(40, 13)
        Me.LinkLabel3.TabIndex = 7
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "More"
        Me.LinkLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Chart3
        '
        Me.Chart3.ChartColors = 1
        Me.Chart3.ChartType = Renvetro.Charts.ChartTypeEnum.clusterbar
        Me.Chart3.CurrencySymbol = "$"
        Me.Chart3.CustomToolbarIsVisible = False
        Me.Chart3.Dimensions = Renvetro.Charts.ChartDimensionsEnum.two
        Me.Chart3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart3.ImageFormat = System.Drawing.Imaging.ImageFormat.Wmf
        Me.Chart3.IsDirty = True
        Me.Chart3.IsTitleVisible = True
        Me.Chart3.LegendFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chart3.Location = New System.Drawing.Point(0, 0)
        Me.Chart3.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Chart3.Name = "Chart3"
        Me.Chart3.Padding = New System.Windows.Forms.Padding(6, 6, 0, 6)
        Me.Chart3.RangeDataSource = Nothing
        Me.Chart3.Size = New System.Drawing.Size(550, 215)
        Me.Chart3.SpreadsheetModel = Nothing
        Me.Chart3.TabIndex = 5
        Me.Chart3.Title = "Chart Title"
        Me.Chart3.TitleFont = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chart3.Use3D = True
        Me.Chart3.UseCustomFormat = False
        Me.Chart3.UseDataGrid = False
        Me.Chart3.UseDataSeriesInRow = True
        Me.Chart3.UseLegend = True
        Me.Chart3.UseStacking = False
        Me.Chart3.XLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chart3.YFormat = Nothing
        Me.Chart3.YLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Dashboard_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "Dashboard_Main"
        Me.Size = New System.Drawing.Size(550, 486)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents Chart3 As Renvetro.Charts.CFX.Windows.Forms.ChartEditor
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Chart1 As Renvetro.Charts.CFX.Windows.Forms.ChartEditor
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents Chart2 As Renvetro.Charts.CFX.Windows.Forms.ChartEditor

End Class
