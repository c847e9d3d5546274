<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IntegraImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IntegraImport))
        Me.InstructionsHtmlView = New Renvetro.HtmlContent.HtmlView()
        Me.ClickImportLabel = New System.Windows.Forms.Label()
        Me.WhatsLink = New System.Windows.Forms.LinkLabel()
        Me.AnnualSalesCombo = New System.Windows.Forms.ComboBox()
        Me.SearchListBox = New System.Windows.Forms.ListBox()
        Me.AnnualSalesLabel = New System.Windows.Forms.Label()
        Me.SelectInstructionsLabel = New System.Windows.Forms.Label()
        Me.SearchButton = New System.Windows.Forms.Button()
        Me.SearchTextBox = New System.Windows.Forms.TextBox()
        Me.ImportButton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.IntegraImport_Header1 = New Renvetro.Views.Bpp.IntegraImport_Header()
        Me.IntegraImport_SubHeader1 = New Renvetro.Views.Bpp.IntegraImport_SubHeader()
        Me.SalesGrowth = New Renvetro.Views.Bpp.IntegraImport_Line()
        Me.IntegraImport_SubHeader2 = New Renvetro.Views.Bpp.IntegraImport_SubHeader()
        Me.IntegraImport_SubHeader3 = New Renvetro.Views.Bpp.IntegraImport_SubHeader()
        Me.AccountsReceivable = New Renvetro.Views.Bpp.IntegraImport_Line()
        Me.Inventory = New Renvetro.Views.Bpp.IntegraImport_Line()
        Me.LongtermAssets = New Renvetro.Views.Bpp.IntegraImport_Line()
        Me.IntegraImport_SubHeader4 = New Renvetro.Views.Bpp.IntegraImport_SubHeader()
        Me.IntegraImport_SubHeader5 = New Renvetro.Views.Bpp.IntegraImport_SubHeader()
        Me.GrossMargin = New Renvetro.Views.Bpp.IntegraImport_Line()
        Me.SGAExp = New Renvetro.Views.Bpp.IntegraImport_Line()
        Me.AdvertisingExpenses = New Renvetro.Views.Bpp.IntegraImport_Line()
        Me.ProfitBefore = New Renvetro.Views.Bpp.IntegraImport_Line()
        Me.IntegraImport_SubHeader6 = New Renvetro.Views.Bpp.IntegraImport_SubHeader()
        Me.IntegraImport_SubHeader7 = New Renvetro.Views.Bpp.IntegraImport_SubHeader()
        Me.Current = New Renvetro.Views.Bpp.IntegraImport_Line()
        Me.Quick = New Renvetro.Views.Bpp.IntegraImport_Line()
        Me.TotalDebtAssets = New Renvetro.Views.Bpp.IntegraImport_Line()
        Me.PretaxNetWorth = New Renvetro.Views.Bpp.IntegraImport_Line()
        Me.PretaxAssets = New Renvetro.Views.Bpp.IntegraImport_Line()
        Me.SelectIndustryLabel = New System.Windows.Forms.Label()
        Me.IndustrySearchLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'InstructionsHtmlView
        '
        Me.InstructionsHtmlView.AccessibleDescription = Nothing
        Me.InstructionsHtmlView.AccessibleName = Nothing
        resources.ApplyResources(Me.InstructionsHtmlView, "InstructionsHtmlView")
        Me.InstructionsHtmlView.BackgroundImage = Nothing
        Me.InstructionsHtmlView.Font = Nothing
        Me.InstructionsHtmlView.Name = "InstructionsHtmlView"
        '
        'ClickImportLabel
        '
        Me.ClickImportLabel.AccessibleDescription = Nothing
        Me.ClickImportLabel.AccessibleName = Nothing
        resources.ApplyResources(Me.ClickImportLabel, "ClickImportLabel")
        Me.ClickImportLabel.Font = Nothing
        Me.ClickImportLabel.Name = "ClickImportLabel"
        '
        'WhatsLink
        '
        Me.WhatsLink.AccessibleDescription = Nothing
        Me.WhatsLink.AccessibleName = Nothing
        resources.ApplyResources(Me.WhatsLink, "WhatsLink")
        Me.WhatsLink.Font = Nothing
        Me.WhatsLink.Name = "WhatsLink"
        Me.WhatsLink.TabStop = True
        '
        'AnnualSalesCombo
        '
        Me.AnnualSalesCombo.AccessibleDescription = Nothing
        Me.AnnualSalesCombo.AccessibleName = Nothing
        resources.ApplyResources(Me.AnnualSalesCombo, "AnnualSalesCombo")
        Me.AnnualSalesCombo.BackgroundImage = Nothing
        Me.AnnualSalesCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AnnualSalesCombo.Font = Nothing
        Me.AnnualSalesCombo.FormattingEnabled = True
        Me.AnnualSalesCombo.Name = "AnnualSalesCombo"
        '
        'SearchListBox
        '
        Me.SearchListBox.AccessibleDescription = Nothing
        Me.SearchListBox.AccessibleName = Nothing
        resources.ApplyResources(Me.SearchListBox, "SearchListBox")
        Me.SearchListBox.BackgroundImage = Nothing
        Me.SearchListBox.Font = Nothing
        Me.SearchListBox.FormattingEnabled = True
        Me.SearchListBox.MinimumSize = New System.Drawing.Size(256, 108)
        Me.SearchListBox.Name = "SearchListBox"
        '
        'AnnualSalesLabel
        '
        Me.AnnualSalesLabel.AccessibleDescription = Nothing
        Me.AnnualSalesLabel.AccessibleName = Nothing
        resources.ApplyResources(Me.AnnualSalesLabel, "AnnualSalesLabel")
        Me.AnnualSalesLabel.Font = Nothing
        Me.AnnualSalesLabel.Name = "AnnualSalesLabel"
        '
        'SelectInstructionsLabel
        '
        Me.SelectInstructionsLabel.AccessibleDescription = Nothing
        Me.SelectInstructionsLabel.AccessibleName = Nothing
        resources.ApplyResources(Me.SelectInstructionsLabel, "SelectInstructionsLabel")
        Me.SelectInstructionsLabel.Font = Nothing
        Me.SelectInstructionsLabel.Name = "SelectInstructionsLabel"
        '
        'SearchButton
        '
        Me.SearchButton.AccessibleDescription = Nothing
        Me.SearchButton.AccessibleName = Nothing
        resources.ApplyResources(Me.SearchButton, "SearchButton")
        Me.SearchButton.BackgroundImage = Nothing
        Me.SearchButton.Font = Nothing
        Me.SearchButton.MaximumSize = New System.Drawing.Size(84, 23)
        Me.SearchButton.MinimumSize = New System.Drawing.Size(84, 23)
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.UseVisualStyleBackColor = True
        '
        'SearchTextBox
        '
        Me.SearchTextBox.AccessibleDescription = Nothing
        Me.SearchTextBox.AccessibleName = Nothing
        resources.ApplyResources(Me.SearchTextBox, "SearchTextBox")
        Me.SearchTextBox.BackgroundImage = Nothing
        Me.SearchTextBox.Font = Nothing
        Me.SearchTextBox.Name = "SearchTextBox"
        '
        'ImportButton
        '
        Me.ImportButton.AccessibleDescription = Nothing
        Me.ImportButton.AccessibleName = Nothing
        resources.ApplyResources(Me.ImportButton, "ImportButton")
        Me.ImportButton.BackgroundImage = Nothing
        Me.ImportButton.Font = Nothing
        Me.ImportButton.Name = "ImportButton"
        Me.ImportButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = Nothing
        Me.GroupBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.BackgroundImage = Nothing
        Me.GroupBox1.Controls.Add(Me.FlowLayoutPanel1)
        Me.GroupBox1.Font = Nothing
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AccessibleDescription = Nothing
        Me.FlowLayoutPanel1.AccessibleName = Nothing
        resources.ApplyResources(Me.FlowLayoutPanel1, "FlowLayoutPanel1")
        Me.FlowLayoutPanel1.BackgroundImage = Nothing
        Me.FlowLayoutPanel1.CausesValidation = False
        Me.FlowLayoutPanel1.Controls.Add(Me.IntegraImport_Header1)
        Me.FlowLayoutPanel1.Controls.Add(Me.IntegraImport_SubHeader1)
        Me.FlowLayoutPanel1.Controls.Add(Me.SalesGrowth)
        Me.FlowLayoutPanel1.Controls.Add(Me.IntegraImport_SubHeader2)
        Me.FlowLayoutPanel1.Controls.Add(Me.IntegraImport_SubHeader3)
        Me.FlowLayoutPanel1.Controls.Add(Me.AccountsReceivable)
        Me.FlowLayoutPanel1.Controls.Add(Me.Inventory)
        Me.FlowLayoutPanel1.Controls.Add(Me.LongtermAssets)
        Me.FlowLayoutPanel1.Controls.Add(Me.IntegraImport_SubHeader4)
        Me.FlowLayoutPanel1.Controls.Add(Me.IntegraImport_SubHeader5)
        Me.FlowLayoutPanel1.Controls.Add(Me.GrossMargin)
        Me.FlowLayoutPanel1.Controls.Add(Me.SGAExp)
        Me.FlowLayoutPanel1.Controls.Add(Me.AdvertisingExpenses)
        Me.FlowLayoutPanel1.Controls.Add(Me.ProfitBefore)
        Me.FlowLayoutPanel1.Controls.Add(Me.IntegraImport_SubHeader6)
        Me.FlowLayoutPanel1.Controls.Add(Me.IntegraImport_SubHeader7)
        Me.FlowLayoutPanel1.Controls.Add(Me.Current)
        Me.FlowLayoutPanel1.Controls.Add(Me.Quick)
        Me.FlowLayoutPanel1.Controls.Add(Me.TotalDebtAssets)
        Me.FlowLayoutPanel1.Controls.Add(Me.PretaxNetWorth)
        Me.FlowLayoutPanel1.Controls.Add(Me.PretaxAssets)
        Me.FlowLayoutPanel1.Font = Nothing
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        '
        'IntegraImport_Header1
        '
        Me.IntegraImport_Header1.AccessibleDescription = Nothing
        Me.IntegraImport_Header1.AccessibleName = Nothing
        resources.ApplyResources(Me.IntegraImport_Header1, "IntegraImport_Header1")
        Me.IntegraImport_Header1.BackgroundImage = Nothing
        Me.IntegraImport_Header1.Font = Nothing
        Me.IntegraImport_Header1.Name = "IntegraImport_Header1"
        Me.IntegraImport_Header1.PlanYear = "Plan 2008"
        '
        'IntegraImport_SubHeader1
        '
        Me.IntegraImport_SubHeader1.AccessibleDescription = Nothing
        Me.IntegraImport_SubHeader1.AccessibleName = Nothing
        resources.ApplyResources(Me.IntegraImport_SubHeader1, "IntegraImport_SubHeader1")
        Me.IntegraImport_SubHeader1.BackgroundImage = Nothing
        Me.IntegraImport_SubHeader1.Font = Nothing
        Me.IntegraImport_SubHeader1.HeaderText = ""
        Me.IntegraImport_SubHeader1.Name = "IntegraImport_SubHeader1"
        '
        'SalesGrowth
        '
        Me.SalesGrowth.AccessibleDescription = Nothing
        Me.SalesGrowth.AccessibleName = Nothing
        resources.ApplyResources(Me.SalesGrowth, "SalesGrowth")
        Me.SalesGrowth.BackgroundImage = Nothing
        Me.SalesGrowth.Font = Nothing
        Me.SalesGrowth.Industry = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SalesGrowth.IndustryDesciption = "Industry Description"
        Me.SalesGrowth.Name = "SalesGrowth"
        Me.SalesGrowth.Planned = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SalesGrowth.Rowlabel = "Sales Growth"
        '
        'IntegraImport_SubHeader2
        '
        Me.IntegraImport_SubHeader2.AccessibleDescription = Nothing
        Me.IntegraImport_SubHeader2.AccessibleName = Nothing
        resources.ApplyResources(Me.IntegraImport_SubHeader2, "IntegraImport_SubHeader2")
        Me.IntegraImport_SubHeader2.BackgroundImage = Nothing
        Me.IntegraImport_SubHeader2.Font = Nothing
        Me.IntegraImport_SubHeader2.HeaderText = ""
        Me.IntegraImport_SubHeader2.Name = "IntegraImport_SubHeader2"
        '
        'IntegraImport_SubHeader3
        '
        Me.IntegraImport_SubHeader3.AccessibleDescription = Nothing
        Me.IntegraImport_SubHeader3.AccessibleName = Nothing
        resources.ApplyResources(Me.IntegraImport_SubHeader3, "IntegraImport_SubHeader3")
        Me.IntegraImport_SubHeader3.BackgroundImage = Nothing
        Me.IntegraImport_SubHeader3.Font = Nothing
        Me.IntegraImport_SubHeader3.HeaderText = "Percent of Total Assets"
        Me.IntegraImport_SubHeader3.Name = "IntegraImport_SubHeader3"
        '
        'AccountsReceivable
        '
        Me.AccountsReceivable.AccessibleDescription = Nothing
        Me.AccountsReceivable.AccessibleName = Nothing
        resources.ApplyResources(Me.AccountsReceivable, "AccountsReceivable")
        Me.AccountsReceivable.BackgroundImage = Nothing
        Me.AccountsReceivable.Font = Nothing
        Me.AccountsReceivable.Industry = New Decimal(New Integer() {0, 0, 0, 0})
        Me.AccountsReceivable.IndustryDesciption = "Industry Description"
        Me.AccountsReceivable.Name = "AccountsReceivable"
        Me.AccountsReceivable.Planned = New Decimal(New Integer() {0, 0, 0, 0})
        Me.AccountsReceivable.Rowlabel = "Accounts Receivable"
        '
        'Inventory
        '
        Me.Inventory.AccessibleDescription = Nothing
        Me.Inventory.AccessibleName = Nothing
        resources.ApplyResources(Me.Inventory, "Inventory")
        Me.Inventory.BackgroundImage = Nothing
        Me.Inventory.Font = Nothing
        Me.Inventory.Industry = New Decimal(New Integer() {0, 0, 0, 0})
        Me.Inventory.IndustryDesciption = "Industry Description"
        Me.Inventory.Name = "Inventory"
        Me.Inventory.Planned = New Decimal(New Integer() {0, 0, 0, 0})
        Me.Inventory.Rowlabel = "Inventory"
        '
        'LongtermAssets
        '
        Me.LongtermAssets.AccessibleDescription = Nothing
        Me.LongtermAssets.AccessibleName = Nothing
        resources.ApplyResources(Me.LongtermAssets, "LongtermAssets")
        Me.LongtermAssets.BackgroundImage = Nothing
        Me.LongtermAssets.Font = Nothing
        Me.LongtermAssets.Industry = New Decimal(New Integer() {0, 0, 0, 0})
        Me.LongtermAssets.IndustryDesciption = "Industry Description"
        Me.LongtermAssets.Name = "LongtermAssets"
        Me.LongtermAssets.Planned = New Decimal(New Integer() {0, 0, 0, 0})
        Me.LongtermAssets.Rowlabel = "Long-term Assets"
        '
        'IntegraImport_SubHeader4
        '
        Me.IntegraImport_SubHeader4.AccessibleDescription = Nothing
        Me.IntegraImport_SubHeader4.AccessibleName = Nothing
        resources.ApplyResources(Me.IntegraImport_SubHeader4, "IntegraImport_SubHeader4")
        Me.IntegraImport_SubHeader4.BackgroundImage = Nothing
        Me.IntegraImport_SubHeader4.Font = Nothing
        Me.IntegraImport_SubHeader4.HeaderText = ""
        Me.IntegraImport_SubHeader4.Name = "IntegraImport_SubHeader4"
        '
        'IntegraImport_SubHeader5
        '
        Me.IntegraImport_SubHeader5.AccessibleDescription = Nothing
        Me.IntegraImport_SubHeader5.AccessibleName = Nothing
        resources.ApplyResources(Me.IntegraImport_SubHeader5, "IntegraImport_SubHeader5")
        Me.IntegraImport_SubHeader5.BackgroundImage = Nothing
        Me.IntegraImport_SubHeader5.Font = Nothing
        Me.IntegraImport_SubHeader5.HeaderText = "Percent of Sales"
        Me.IntegraImport_SubHeader5.Name = "IntegraImport_SubHeader5"
        '
        'GrossMargin
        '
        Me.GrossMargin.AccessibleDescription = Nothing
        Me.GrossMargin.AccessibleName = Nothing
        resources.ApplyResources(Me.GrossMargin, "GrossMargin")
        Me.GrossMargin.BackgroundImage = Nothing
        Me.GrossMargin.Font = Nothing
        Me.GrossMargin.Industry = New Decimal(New Integer() {0, 0, 0, 0})
        Me.GrossMargin.IndustryDesciption = "Industry Description"
        Me.GrossMargin.Name = "GrossMargin"
        Me.GrossMargin.Planned = New Decimal(New Integer() {0, 0, 0, 0})
        Me.GrossMargin.Rowlabel = "Gross margin"
        '
        'SGAExp
        '
        Me.SGAExp.AccessibleDescription = Nothing
        Me.SGAExp.AccessibleName = Nothing
        resources.ApplyResources(Me.SGAExp, "SGAExp")
        Me.SGAExp.BackgroundImage = Nothing
        Me.SGAExp.Font = Nothing
        Me.SGAExp.Industry = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SGAExp.IndustryDesciption = "Industry Description"
        Me.SGAExp.Name = "SGAExp"
        Me.SGAExp.Planned = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SGAExp.Rowlabel = "S.G. & A. Exp"
        '
        'AdvertisingExpenses
        '
        Me.AdvertisingExpenses.AccessibleDescription = Nothing
        Me.AdvertisingExpenses.AccessibleName = Nothing
        resources.ApplyResources(Me.AdvertisingExpenses, "AdvertisingExpenses")
        Me.AdvertisingExpenses.BackgroundImage = Nothing
        Me.AdvertisingExpenses.Font = Nothing
        Me.AdvertisingExpenses.Industry = New Decimal(New Integer() {0, 0, 0, 0})
        Me.AdvertisingExpenses.IndustryDesciption = "Industry Description"
        Me.AdvertisingExpenses.Name = "AdvertisingExpenses"
        Me.AdvertisingExpenses.Planned = New Decimal(New Integer() {0, 0, 0, 0})
        Me.AdvertisingExpenses.Rowlabel = "Advertising Expenses"
        '
        'ProfitBefore
        '
        Me.ProfitBefore.AccessibleDescription = Nothing
        Me.ProfitBefore.AccessibleName = Nothing
        resources.ApplyResources(Me.ProfitBefore, "ProfitBefore")
        Me.ProfitBefore.BackgroundImage = Nothing
        Me.ProfitBefore.Font = Nothing
        Me.ProfitBefore.Industry = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ProfitBefore.IndustryDesciption = "Industry Description"
        Me.ProfitBefore.Name = "ProfitBefore"
        Me.ProfitBefore.Planned = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ProfitBefore.Rowlabel = "Profit Before Interest and Taxes"
        '
        'IntegraImport_SubHeader6
        '
        Me.IntegraImport_SubHeader6.AccessibleDescription = Nothing
        Me.IntegraImport_SubHeader6.AccessibleName = Nothing
        resources.ApplyResources(Me.IntegraImport_SubHeader6, "IntegraImport_SubHeader6")
        Me.IntegraImport_SubHeader6.BackgroundImage = Nothing
        Me.IntegraImport_SubHeader6.Font = Nothing
        Me.IntegraImport_SubHeader6.HeaderText = ""
        Me.IntegraImport_SubHeader6.Name = "IntegraImport_SubHeader6"
        '
        'IntegraImport_SubHeader7
        '
        Me.IntegraImport_SubHeader7.AccessibleDescription = Nothing
        Me.IntegraImport_SubHeader7.AccessibleName = Nothing
        resources.ApplyResources(Me.IntegraImport_SubHeader7, "IntegraImport_SubHeader7")
        Me.IntegraImport_SubHeader7.BackgroundImage = Nothing
        Me.IntegraImport_SubHeader7.Font = Nothing
        Me.IntegraImport_SubHeader7.HeaderText = "Main Ratios"
        Me.IntegraImport_SubHeader7.Name = "IntegraImport_SubHeader7"
        '
        'Current
        '
        Me.Current.AccessibleDescription = Nothing
        Me.Current.AccessibleName = Nothing
        resources.ApplyResources(Me.Current, "Current")
        Me.Current.BackgroundImage = Nothing
        Me.Current.Font = Nothing
        Me.Current.Industry = New Decimal(New Integer() {0, 0, 0, 0})
        Me.Current.IndustryDesciption = "Industry Description"
        Me.Current.Name = "Current"
        Me.Current.Planned = New Decimal(New Integer() {0, 0, 0, 0})
        Me.Current.Rowlabel = "Current"
        '
        'Quick
        '
        Me.Quick.AccessibleDescription = Nothing
        Me.Quick.AccessibleName = Nothing
        resources.ApplyResources(Me.Quick, "Quick")
        Me.Quick.BackgroundImage = Nothing
        Me.Quick.Font = Nothing
        Me.Quick.Industry = New Decimal(New Integer() {0, 0, 0, 0})
        Me.Quick.IndustryDesciption = "Industry Description"
        Me.Quick.Name = "Quick"
        Me.Quick.Planned = New Decimal(New Integer() {0, 0, 0, 0})
        Me.Quick.Rowlabel = "Quick"
        '
        'TotalDebtAssets
        '
        Me.TotalDebtAssets.AccessibleDescription = Nothing
        Me.TotalDebtAssets.AccessibleName = Nothing
        resources.ApplyResources(Me.TotalDebtAssets, "TotalDebtAssets")
        Me.TotalDebtAssets.BackgroundImage = Nothing
        Me.TotalDebtAssets.Font = Nothing
        Me.TotalDebtAssets.Industry = New Decimal(New Integer() {0, 0, 0, 0})
        Me.TotalDebtAssets.IndustryDesciption = "Industry Description"
        Me.TotalDebtAssets.Name = "TotalDebtAssets"
        Me.TotalDebtAssets.Planned = New Decimal(New Integer() {0, 0, 0, 0})
        Me.TotalDebtAssets.Rowlabel = "Total Debt to Total Assets"
        '
        'PretaxNetWorth
        '
        Me.PretaxNetWorth.AccessibleDescription = Nothing
        Me.PretaxNetWorth.AccessibleName = Nothing
        resources.ApplyResources(Me.PretaxNetWorth, "PretaxNetWorth")
        Me.PretaxNetWorth.BackgroundImage = Nothing
        Me.PretaxNetWorth.Font = Nothing
        Me.PretaxNetWorth.Industry = New Decimal(New Integer() {0, 0, 0, 0})
        Me.PretaxNetWorth.IndustryDesciption = "Industry Description"
        Me.PretaxNetWorth.Name = "PretaxNetWorth"
        Me.PretaxNetWorth.Planned = New Decimal(New Integer() {0, 0, 0, 0})
        Me.PretaxNetWorth.Rowlabel = "Pre-tax Return on Net Worth"
        '
        'PretaxAssets
        '
        Me.PretaxAssets.AccessibleDescription = Nothing
        Me.PretaxAssets.AccessibleName = Nothing
        resources.ApplyResources(Me.PretaxAssets, "PretaxAssets")
        Me.PretaxAssets.BackgroundImage = Nothing
        Me.PretaxAssets.Font = Nothing
        Me.PretaxAssets.Industry = New Decimal(New Integer() {0, 0, 0, 0})
        Me.PretaxAssets.IndustryDesciption = "Industry Description"
        Me.PretaxAssets.Name = "PretaxAssets"
        Me.PretaxAssets.Planned = New Decimal(New Integer() {0, 0, 0, 0})
        Me.PretaxAssets.Rowlabel = "Pre-tax Return on Assets"
        '
        'SelectIndustryLabel
        '
        Me.SelectIndustryLabel.AccessibleDescription = Nothing
        Me.SelectIndustryLabel.AccessibleName = Nothing
        resources.ApplyResources(Me.SelectIndustryLabel, "SelectIndustryLabel")
        Me.SelectIndustryLabel.Font = Nothing
        Me.SelectIndustryLabel.Name = "SelectIndustryLabel"
        '
        'IndustrySearchLabel
        '
        Me.IndustrySearchLabel.AccessibleDescription = Nothing
        Me.IndustrySearchLabel.AccessibleName = Nothing
        resources.ApplyResources(Me.IndustrySearchLabel, "IndustrySearchLabel")
        Me.IndustrySearchLabel.Font = Nothing
        Me.IndustrySearchLabel.Name = "IndustrySearchLabel"
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'IntegraImport
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ClickImportLabel)
        Me.Controls.Add(Me.WhatsLink)
        Me.Controls.Add(Me.AnnualSalesCombo)
        Me.Controls.Add(Me.SearchListBox)
        Me.Controls.Add(Me.AnnualSalesLabel)
        Me.Controls.Add(Me.SelectInstructionsLabel)
        Me.Controls.Add(Me.SearchButton)
        Me.Controls.Add(Me.SearchTextBox)
        Me.Controls.Add(Me.ImportButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.SelectIndustryLabel)
        Me.Controls.Add(Me.IndustrySearchLabel)
        Me.Controls.Add(Me.InstructionsHtmlView)
        Me.Font = Nothing
        Me.Name = "IntegraImport"
        Me.GroupBox1.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InstructionsHtmlView As Renvetro.HtmlContent.HtmlView
    Friend WithEvents ClickImportLabel As System.Windows.Forms.Label
    Friend WithEvents WhatsLink As System.Windows.Forms.LinkLabel
    Friend WithEvents AnnualSalesCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SearchListBox As System.Windows.Forms.ListBox
    Friend WithEvents AnnualSalesLabel As System.Windows.Forms.Label
    Friend WithEvents SelectInstructionsLabel As System.Windows.Forms.Label
    Friend WithEvents SearchButton As System.Windows.Forms.Button
    Friend WithEvents SearchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ImportButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents IntegraImport_Header1 As Renvetro.Views.Bpp.IntegraImport_Header
    Friend WithEvents IntegraImport_SubHeader1 As Renvetro.Views.Bpp.IntegraImport_SubHeader
    Friend WithEvents SalesGrowth As Renvetro.Views.Bpp.IntegraImport_Line
    Friend WithEvents IntegraImport_SubHeader2 As Renvetro.Views.Bpp.IntegraImport_SubHeader
    Friend WithEvents IntegraImport_SubHeader3 As Renvetro.Views.Bpp.IntegraImport_SubHeader
    Friend WithEvents AccountsReceivable As Renvetro.Views.Bpp.IntegraImport_Line
    Friend WithEvents Inventory As Renvetro.Views.Bpp.IntegraImport_Line
    Friend WithEvents LongtermAssets As Renvetro.Views.Bpp.IntegraImport_Line
    Friend WithEvents IntegraImport_SubHeader4 As Renvetro.Views.Bpp.IntegraImport_SubHeader
    Friend WithEvents IntegraImport_SubHeader5 As Renvetro.Views.Bpp.IntegraImport_SubHeader
    Friend WithEvents GrossMargin As Renvetro.Views.Bpp.IntegraImport_Line
    Friend WithEvents SGAExp As Renvetro.Views.Bpp.IntegraImport_Line
    Friend WithEvents AdvertisingExpenses As Renvetro.Views.Bpp.IntegraImport_Line
    Friend WithEvents ProfitBefore As Renvetro.Views.Bpp.IntegraImport_Line
    Friend WithEvents IntegraImport_SubHeader6 As Renvetro.Views.Bpp.IntegraImport_SubHeader
    Friend WithEvents IntegraImport_SubHeader7 As Renvetro.Views.Bpp.IntegraImport_SubHeader
    Friend WithEvents Current As Renvetro.Views.Bpp.IntegraImport_Line
    Friend WithEvents Quick As Renvetro.Views.Bpp.IntegraImport_Line
    Friend WithEvents TotalDebtAssets As Renvetro.Views.Bpp.IntegraImport_Line
    Friend WithEvents PretaxNetWorth As Renvetro.Views.Bpp.IntegraImport_Line
    Friend WithEvents PretaxAssets As Renvetro.Views.Bpp.IntegraImport_Line
    Friend WithEvents SelectIndustryLabel As System.Windows.Forms.Label
    Friend WithEvents IndustrySearchLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
