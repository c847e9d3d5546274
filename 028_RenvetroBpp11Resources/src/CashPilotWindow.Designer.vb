<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CashPilotWindow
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CashPilotWindow))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ChartDisplay2 = New Renvetro.Charts.CFX.Windows.Forms.ChartEditor
        Me.ChartDisplay = New Renvetro.Charts.CFX.Windows.Forms.ChartEditor
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ChartDisplayAdjusted2 = New Renvetro.Charts.CFX.Windows.Forms.ChartEditor
        Me.ChartDisplayAdjusted = New Renvetro.Charts.CFX.Windows.Forms.ChartEditor
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.InventoryPurchase = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.ButtonReset = New System.Windows.Forms.Button
        Me.SalesOnCreditPercent = New System.Windows.Forms.NumericUpDown
        Me.CollectionDays = New System.Windows.Forms.NumericUpDown
        Me.PaymentDelay = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.InventoryOnHand = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.RadioYear2 = New System.Windows.Forms.RadioButton
        Me.RadioYear1 = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ButtonClose = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.SalesOnCreditPercent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CollectionDays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaymentDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InventoryOnHand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.AccessibleDescription = Nothing
        Me.SplitContainer1.AccessibleName = Nothing
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.BackgroundImage = Nothing
        Me.SplitContainer1.Font = Nothing
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.AccessibleDescription = Nothing
        Me.SplitContainer1.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.SplitContainer1.Panel1, "SplitContainer1.Panel1")
        Me.SplitContainer1.Panel1.BackgroundImage = Nothing
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel1.Font = Nothing
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.AccessibleDescription = Nothing
        Me.SplitContainer1.Panel2.AccessibleName = Nothing
        resources.ApplyResources(Me.SplitContainer1.Panel2, "SplitContainer1.Panel2")
        Me.SplitContainer1.Panel2.BackgroundImage = Nothing
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel2.Font = Nothing
        '
        'SplitContainer2
        '
        Me.SplitContainer2.AccessibleDescription = Nothing
        Me.SplitContainer2.AccessibleName = Nothing
        resources.ApplyResources(Me.SplitContainer2, "SplitContainer2")
        Me.SplitContainer2.BackgroundImage = Nothing
        Me.SplitContainer2.Font = Nothing
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.AccessibleDescription = Nothing
        Me.SplitContainer2.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.SplitContainer2.Panel1, "SplitContainer2.Panel1")
        Me.SplitContainer2.Panel1.BackgroundImage = Nothing
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer2.Panel1.Font = Nothing
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.AccessibleDescription = Nothing
        Me.SplitContainer2.Panel2.AccessibleName = Nothing
        resources.ApplyResources(Me.SplitContainer2.Panel2, "SplitContainer2.Panel2")
        Me.SplitContainer2.Panel2.BackgroundImage = Nothing
        Me.SplitContainer2.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer2.Panel2.Font = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = Nothing
        Me.GroupBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.BackgroundImage = Nothing
        Me.GroupBox1.Controls.Add(Me.ChartDisplay2)
        Me.GroupBox1.Controls.Add(Me.ChartDisplay)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'ChartDisplay2
        '
        Me.ChartDisplay2.AccessibleDescription = Nothing
        Me.ChartDisplay2.AccessibleName = Nothing
        resources.ApplyResources(Me.ChartDisplay2, "ChartDisplay2")
        Me.ChartDisplay2.BackgroundImage = Nothing
        Me.ChartDisplay2.ChartColors = 1
        Me.ChartDisplay2.ChartType = Renvetro.Charts.ChartTypeEnum.clusterbar
        Me.ChartDisplay2.CurrencySymbol = "$"
        Me.ChartDisplay2.CustomToolbarIsVisible = False
        Me.ChartDisplay2.Dimensions = Renvetro.Charts.ChartDimensionsEnum.two
        Me.ChartDisplay2.ImageFormat = System.Drawing.Imaging.ImageFormat.Wmf
        Me.ChartDisplay2.IsDirty = True
        Me.ChartDisplay2.IsTitleVisible = False
        Me.ChartDisplay2.LegendFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChartDisplay2.Name = "ChartDisplay2"
        Me.ChartDisplay2.RangeDataSource = Nothing
        Me.ChartDisplay2.SpreadsheetModel = Nothing
        Me.ChartDisplay2.Title = "Chart Title"
        Me.ChartDisplay2.TitleFont = Nothing
        Me.ChartDisplay2.Use3D = True
        Me.ChartDisplay2.UseCustomFormat = False
        Me.ChartDisplay2.UseDataGrid = False
        Me.ChartDisplay2.UseDataSeriesInRow = True
        Me.ChartDisplay2.UseLegend = True
        Me.ChartDisplay2.UseStacking = False
        Me.ChartDisplay2.XLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChartDisplay2.YFormat = Nothing
        Me.ChartDisplay2.YLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'ChartDisplay
        '
        Me.ChartDisplay.AccessibleDescription = Nothing
        Me.ChartDisplay.AccessibleName = Nothing
        resources.ApplyResources(Me.ChartDisplay, "ChartDisplay")
        Me.ChartDisplay.BackgroundImage = Nothing
        Me.ChartDisplay.ChartColors = 1
        Me.ChartDisplay.ChartType = Renvetro.Charts.ChartTypeEnum.clusterbar
        Me.ChartDisplay.CurrencySymbol = "$"
        Me.ChartDisplay.CustomToolbarIsVisible = False
        Me.ChartDisplay.Dimensions = Renvetro.Charts.ChartDimensionsEnum.two
        Me.ChartDisplay.ImageFormat = System.Drawing.Imaging.ImageFormat.Wmf
        Me.ChartDisplay.IsDirty = True
        Me.ChartDisplay.IsTitleVisible = False
        Me.ChartDisplay.LegendFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChartDisplay.Name = "ChartDisplay"
        Me.ChartDisplay.RangeDataSource = Nothing
        Me.ChartDisplay.SpreadsheetModel = Nothing
        Me.ChartDisplay.Title = "Chart Title"
        Me.ChartDisplay.TitleFont = Nothing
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
        'GroupBox2
        '
        Me.GroupBox2.AccessibleDescription = Nothing
        Me.GroupBox2.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.BackgroundImage = Nothing
        Me.GroupBox2.Controls.Add(Me.ChartDisplayAdjusted2)
        Me.GroupBox2.Controls.Add(Me.ChartDisplayAdjusted)
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'ChartDisplayAdjusted2
        '
        Me.ChartDisplayAdjusted2.AccessibleDescription = Nothing
        Me.ChartDisplayAdjusted2.AccessibleName = Nothing
        resources.ApplyResources(Me.ChartDisplayAdjusted2, "ChartDisplayAdjusted2")
        Me.ChartDisplayAdjusted2.BackgroundImage = Nothing
        Me.ChartDisplayAdjusted2.ChartColors = 1
        Me.ChartDisplayAdjusted2.ChartType = Renvetro.Charts.ChartTypeEnum.clusterbar
        Me.ChartDisplayAdjusted2.CurrencySymbol = "$"
        Me.ChartDisplayAdjusted2.CustomToolbarIsVisible = False
        Me.ChartDisplayAdjusted2.Dimensions = Renvetro.Charts.ChartDimensionsEnum.two
        Me.ChartDisplayAdjusted2.ImageFormat = System.Drawing.Imaging.ImageFormat.Wmf
        Me.ChartDisplayAdjusted2.IsDirty = True
        Me.ChartDisplayAdjusted2.IsTitleVisible = False
        Me.ChartDisplayAdjusted2.LegendFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChartDisplayAdjusted2.Name = "ChartDisplayAdjusted2"
        Me.ChartDisplayAdjusted2.RangeDataSource = Nothing
        Me.ChartDisplayAdjusted2.SpreadsheetModel = Nothing
        Me.ChartDisplayAdjusted2.Title = "Chart Title"
        Me.ChartDisplayAdjusted2.TitleFont = Nothing
        Me.ChartDisplayAdjusted2.Use3D = True
        Me.ChartDisplayAdjusted2.UseCustomFormat = False
        Me.ChartDisplayAdjusted2.UseDataGrid = False
        Me.ChartDisplayAdjusted2.UseDataSeriesInRow = True
        Me.ChartDisplayAdjusted2.UseLegend = True
        Me.ChartDisplayAdjusted2.UseStacking = False
        Me.ChartDisplayAdjusted2.XLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChartDisplayAdjusted2.YFormat = Nothing
        Me.ChartDisplayAdjusted2.YLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'ChartDisplayAdjusted
        '
        Me.ChartDisplayAdjusted.AccessibleDescription = Nothing
        Me.ChartDisplayAdjusted.AccessibleName = Nothing
        resources.ApplyResources(Me.ChartDisplayAdjusted, "ChartDisplayAdjusted")
        Me.ChartDisplayAdjusted.BackgroundImage = Nothing
        Me.ChartDisplayAdjusted.ChartColors = 1
        Me.ChartDisplayAdjusted.ChartType = Renvetro.Charts.ChartTypeEnum.clusterbar
        Me.ChartDisplayAdjusted.CurrencySymbol = "$"
        Me.ChartDisplayAdjusted.CustomToolbarIsVisible = False
        Me.ChartDisplayAdjusted.Dimensions = Renvetro.Charts.ChartDimensionsEnum.two
        Me.ChartDisplayAdjusted.ImageFormat = System.Drawing.Imaging.ImageFormat.Wmf
        Me.ChartDisplayAdjusted.IsDirty = True
        Me.ChartDisplayAdjusted.IsTitleVisible = False
        Me.ChartDisplayAdjusted.LegendFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChartDisplayAdjusted.Name = "ChartDisplayAdjusted"
        Me.ChartDisplayAdjusted.RangeDataSource = Nothing
        Me.ChartDisplayAdjusted.SpreadsheetModel = Nothing
        Me.ChartDisplayAdjusted.Title = "Chart Title"
        Me.ChartDisplayAdjusted.TitleFont = Nothing
        Me.ChartDisplayAdjusted.Use3D = True
        Me.ChartDisplayAdjusted.UseCustomFormat = False
        Me.ChartDisplayAdjusted.UseDataGrid = False
        Me.ChartDisplayAdjusted.UseDataSeriesInRow = True
        Me.ChartDisplayAdjusted.UseLegend = True
        Me.ChartDisplayAdjusted.UseStacking = False
        Me.ChartDisplayAdjusted.XLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChartDisplayAdjusted.YFormat = Nothing
        Me.ChartDisplayAdjusted.YLabelsFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'GroupBox3
        '
        Me.GroupBox3.AccessibleDescription = Nothing
        Me.GroupBox3.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.BackgroundImage = Nothing
        Me.GroupBox3.Controls.Add(Me.Panel2)
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.AccessibleDescription = Nothing
        Me.Panel2.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.BackgroundImage = Nothing
        Me.Panel2.Controls.Add(Me.InventoryPurchase)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.LinkLabel2)
        Me.Panel2.Controls.Add(Me.GroupBox4)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.ButtonReset)
        Me.Panel2.Controls.Add(Me.SalesOnCreditPercent)
        Me.Panel2.Controls.Add(Me.CollectionDays)
        Me.Panel2.Controls.Add(Me.PaymentDelay)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.InventoryOnHand)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.RadioYear2)
        Me.Panel2.Controls.Add(Me.RadioYear1)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Panel2.Name = "Panel2"
        '
        'InventoryPurchase
        '
        Me.InventoryPurchase.AccessibleDescription = Nothing
        Me.InventoryPurchase.AccessibleName = Nothing
        resources.ApplyResources(Me.InventoryPurchase, "InventoryPurchase")
        Me.InventoryPurchase.BackgroundImage = Nothing
        Me.InventoryPurchase.Font = Nothing
        Me.InventoryPurchase.Name = "InventoryPurchase"
        '
        'Label10
        '
        Me.Label10.AccessibleDescription = Nothing
        Me.Label10.AccessibleName = Nothing
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Font = Nothing
        Me.Label10.Name = "Label10"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AccessibleDescription = Nothing
        Me.LinkLabel2.AccessibleName = Nothing
        resources.ApplyResources(Me.LinkLabel2, "LinkLabel2")
        Me.LinkLabel2.Font = Nothing
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.TabStop = True
        '
        'GroupBox4
        '
        Me.GroupBox4.AccessibleDescription = Nothing
        Me.GroupBox4.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.BackgroundImage = Nothing
        Me.GroupBox4.Controls.Add(Me.LinkLabel1)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Font = Nothing
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AccessibleDescription = Nothing
        Me.LinkLabel1.AccessibleName = Nothing
        resources.ApplyResources(Me.LinkLabel1, "LinkLabel1")
        Me.LinkLabel1.Font = Nothing
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabStop = True
        '
        'Label8
        '
        Me.Label8.AccessibleDescription = Nothing
        Me.Label8.AccessibleName = Nothing
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Font = Nothing
        Me.Label8.Name = "Label8"
        '
        'Label9
        '
        Me.Label9.AccessibleDescription = Nothing
        Me.Label9.AccessibleName = Nothing
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Font = Nothing
        Me.Label9.Name = "Label9"
        '
        'ButtonReset
        '
        Me.ButtonReset.AccessibleDescription = Nothing
        Me.ButtonReset.AccessibleName = Nothing
        resources.ApplyResources(Me.ButtonReset, "ButtonReset")
        Me.ButtonReset.BackgroundImage = Nothing
        Me.ButtonReset.Font = Nothing
        Me.ButtonReset.Name = "ButtonReset"
        Me.ButtonReset.UseVisualStyleBackColor = True
        '
        'SalesOnCreditPercent
        '
        Me.SalesOnCreditPercent.AccessibleDescription = Nothing
        Me.SalesOnCreditPercent.AccessibleName = Nothing
        resources.ApplyResources(Me.SalesOnCreditPercent, "SalesOnCreditPercent")
        Me.SalesOnCreditPercent.DecimalPlaces = 2
        Me.SalesOnCreditPercent.Font = Nothing
        Me.SalesOnCreditPercent.Name = "SalesOnCreditPercent"
        '
        'CollectionDays
        '
        Me.CollectionDays.AccessibleDescription = Nothing
        Me.CollectionDays.AccessibleName = Nothing
        resources.ApplyResources(Me.CollectionDays, "CollectionDays")
        Me.CollectionDays.Font = Nothing
        Me.CollectionDays.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.CollectionDays.Name = "CollectionDays"
        '
        'PaymentDelay
        '
        Me.PaymentDelay.AccessibleDescription = Nothing
        Me.PaymentDelay.AccessibleName = Nothing
        resources.ApplyResources(Me.PaymentDelay, "PaymentDelay")
        Me.PaymentDelay.Font = Nothing
        Me.PaymentDelay.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.PaymentDelay.Name = "PaymentDelay"
        '
        'Label7
        '
        Me.Label7.AccessibleDescription = Nothing
        Me.Label7.AccessibleName = Nothing
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Font = Nothing
        Me.Label7.Name = "Label7"
        '
        'InventoryOnHand
        '
        Me.InventoryOnHand.AccessibleDescription = Nothing
        Me.InventoryOnHand.AccessibleName = Nothing
        resources.ApplyResources(Me.InventoryOnHand, "InventoryOnHand")
        Me.InventoryOnHand.DecimalPlaces = 2
        Me.InventoryOnHand.Font = Nothing
        Me.InventoryOnHand.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.InventoryOnHand.Name = "InventoryOnHand"
        '
        'Label6
        '
        Me.Label6.AccessibleDescription = Nothing
        Me.Label6.AccessibleName = Nothing
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Font = Nothing
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = Nothing
        Me.Label5.AccessibleName = Nothing
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Font = Nothing
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Font = Nothing
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'RadioYear2
        '
        Me.RadioYear2.AccessibleDescription = Nothing
        Me.RadioYear2.AccessibleName = Nothing
        resources.ApplyResources(Me.RadioYear2, "RadioYear2")
        Me.RadioYear2.BackgroundImage = Nothing
        Me.RadioYear2.Font = Nothing
        Me.RadioYear2.Name = "RadioYear2"
        Me.RadioYear2.UseVisualStyleBackColor = True
        '
        'RadioYear1
        '
        Me.RadioYear1.AccessibleDescription = Nothing
        Me.RadioYear1.AccessibleName = Nothing
        resources.ApplyResources(Me.RadioYear1, "RadioYear1")
        Me.RadioYear1.BackgroundImage = Nothing
        Me.RadioYear1.Checked = True
        Me.RadioYear1.Font = Nothing
        Me.RadioYear1.Name = "RadioYear1"
        Me.RadioYear1.TabStop = True
        Me.RadioYear1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = Nothing
        Me.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.Controls.Add(Me.ButtonClose)
        Me.Panel1.Font = Nothing
        Me.Panel1.Name = "Panel1"
        '
        'ButtonClose
        '
        Me.ButtonClose.AccessibleDescription = Nothing
        Me.ButtonClose.AccessibleName = Nothing
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.BackgroundImage = Nothing
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonClose.Font = Nothing
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'CashPilotWindow
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.BackgroundImage = Nothing
        Me.CancelButton = Me.ButtonClose
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = Nothing
        Me.Name = "CashPilotWindow"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.SalesOnCreditPercent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CollectionDays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaymentDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InventoryOnHand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ChartDisplay As Renvetro.Charts.CFX.Windows.Forms.ChartEditor
    Friend WithEvents PaymentDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents CollectionDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents SalesOnCreditPercent As System.Windows.Forms.NumericUpDown
    Friend WithEvents InventoryOnHand As System.Windows.Forms.NumericUpDown
    Friend WithEvents InventoryPurchase As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RadioYear2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioYear1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonReset As System.Windows.Forms.Button
    Friend WithEvents ChartDisplayAdjusted As Renvetro.Charts.CFX.Windows.Forms.ChartEditor
    Friend WithEvents ChartDisplay2 As Renvetro.Charts.CFX.Windows.Forms.ChartEditor
    Friend WithEvents ChartDisplayAdjusted2 As Renvetro.Charts.CFX.Windows.Forms.ChartEditor
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
