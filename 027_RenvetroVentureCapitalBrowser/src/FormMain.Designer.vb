<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
    Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
    Me.ListView1 = New System.Windows.Forms.ListView()
    Me.Company = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.City = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.State = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.ComboBoxFundingNeeds = New System.Windows.Forms.ComboBox()
    Me.ComboBoxLocation = New System.Windows.Forms.ComboBox()
    Me.ComboBoxFundingStage = New System.Windows.Forms.ComboBox()
    Me.ComboBoxBusinessIndustry = New System.Windows.Forms.ComboBox()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
    Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
    Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
    Me.LabelName = New System.Windows.Forms.Label()
    Me.LabelAddress1 = New System.Windows.Forms.Label()
    Me.LabelAddress2 = New System.Windows.Forms.Label()
    Me.LabelLocation = New System.Windows.Forms.Label()
    Me.LabelPhone = New System.Windows.Forms.Label()
    Me.LabelFax = New System.Windows.Forms.Label()
    Me.LinkEmail = New System.Windows.Forms.LinkLabel()
    Me.LinkWeb = New System.Windows.Forms.LinkLabel()
    Me.LabelInvestment = New System.Windows.Forms.Label()
    Me.IndustryGroupBox = New System.Windows.Forms.GroupBox()
    Me.IndustryPanel = New System.Windows.Forms.FlowLayoutPanel()
    Me.StagesGroupBox = New System.Windows.Forms.GroupBox()
    Me.StagesPanel = New System.Windows.Forms.FlowLayoutPanel()
    Me.LocationsGroupBox = New System.Windows.Forms.GroupBox()
    Me.LocationsPanel = New System.Windows.Forms.FlowLayoutPanel()
    Me.SplitContainer1.Panel1.SuspendLayout()
    Me.SplitContainer1.Panel2.SuspendLayout()
    Me.SplitContainer1.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.StatusStrip1.SuspendLayout()
    Me.FlowLayoutPanel1.SuspendLayout()
    Me.IndustryGroupBox.SuspendLayout()
    Me.StagesGroupBox.SuspendLayout()
    Me.LocationsGroupBox.SuspendLayout()
    Me.SuspendLayout()
    '
    'SplitContainer1
    '
    Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
    Me.SplitContainer1.Name = "SplitContainer1"
    '
    'SplitContainer1.Panel1
    '
    Me.SplitContainer1.Panel1.Controls.Add(Me.ListView1)
    Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
    Me.SplitContainer1.Panel1.Controls.Add(Me.StatusStrip1)
    '
    'SplitContainer1.Panel2
    '
    Me.SplitContainer1.Panel2.Controls.Add(Me.FlowLayoutPanel1)
    Me.SplitContainer1.Size = New System.Drawing.Size(643, 477)
    Me.SplitContainer1.SplitterDistance = 214
    Me.SplitContainer1.TabIndex = 1
    '
    'ListView1
    '
    Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Company, Me.City, Me.State})
    Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ListView1.HideSelection = False
    Me.ListView1.Location = New System.Drawing.Point(0, 100)
    Me.ListView1.Name = "ListView1"
    Me.ListView1.Size = New System.Drawing.Size(214, 355)
    Me.ListView1.TabIndex = 2
    Me.ListView1.UseCompatibleStateImageBehavior = False
    Me.ListView1.View = System.Windows.Forms.View.Details
    '
    'Company
    '
    Me.Company.Text = "Name"
    Me.Company.Width = 100
    '
    'City
    '
    Me.City.Text = "City"
    '
    'State
    '
    Me.State.Text = "State"
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.ComboBoxFundingNeeds)
    Me.Panel1.Controls.Add(Me.ComboBoxLocation)
    Me.Panel1.Controls.Add(Me.ComboBoxFundingStage)
    Me.Panel1.Controls.Add(Me.ComboBoxBusinessIndustry)
    Me.Panel1.Controls.Add(Me.Label4)
    Me.Panel1.Controls.Add(Me.Label3)
    Me.Panel1.Controls.Add(Me.Label2)
    Me.Panel1.Controls.Add(Me.Label1)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel1.Location = New System.Drawing.Point(0, 0)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(214, 100)
    Me.Panel1.TabIndex = 4
    '
    'ComboBoxFundingNeeds
    '
    Me.ComboBoxFundingNeeds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ComboBoxFundingNeeds.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboBoxFundingNeeds.FormattingEnabled = True
    Me.ComboBoxFundingNeeds.Items.AddRange(New Object() {"- All -", "$0 - $50,000", "$50,000 - $100,000", "$100,000 - $200,000", "$200,000 - $300,000", "$300,000 - $400,000", "$400,000 - $500,000", "$500,000 - $1,000,000", "$1,000,000 - $2,000,000", "$2,000,000 - $5,000,000", "$5,000,000 - $10,000,000", "Above $10,000,000"})
    Me.ComboBoxFundingNeeds.Location = New System.Drawing.Point(99, 73)
    Me.ComboBoxFundingNeeds.Name = "ComboBoxFundingNeeds"
    Me.ComboBoxFundingNeeds.Size = New System.Drawing.Size(108, 21)
    Me.ComboBoxFundingNeeds.TabIndex = 15
    '
    'ComboBoxLocation
    '
    Me.ComboBoxLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ComboBoxLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboBoxLocation.FormattingEnabled = True
    Me.ComboBoxLocation.Location = New System.Drawing.Point(99, 50)
    Me.ComboBoxLocation.Name = "ComboBoxLocation"
    Me.ComboBoxLocation.Size = New System.Drawing.Size(108, 21)
    Me.ComboBoxLocation.TabIndex = 14
    '
    'ComboBoxFundingStage
    '
    Me.ComboBoxFundingStage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ComboBoxFundingStage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboBoxFundingStage.FormattingEnabled = True
    Me.ComboBoxFundingStage.Location = New System.Drawing.Point(99, 28)
    Me.ComboBoxFundingStage.Name = "ComboBoxFundingStage"
    Me.ComboBoxFundingStage.Size = New System.Drawing.Size(108, 21)
    Me.ComboBoxFundingStage.TabIndex = 13
    '
    'ComboBoxBusinessIndustry
    '
    Me.ComboBoxBusinessIndustry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ComboBoxBusinessIndustry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboBoxBusinessIndustry.FormattingEnabled = True
    Me.ComboBoxBusinessIndustry.Location = New System.Drawing.Point(99, 6)
    Me.ComboBoxBusinessIndustry.Name = "ComboBoxBusinessIndustry"
    Me.ComboBoxBusinessIndustry.Size = New System.Drawing.Size(108, 21)
    Me.ComboBoxBusinessIndustry.TabIndex = 12
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(11, 76)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(82, 13)
    Me.Label4.TabIndex = 11
    Me.Label4.Text = "Funding Needs:"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(11, 53)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(51, 13)
    Me.Label3.TabIndex = 10
    Me.Label3.Text = "Location:"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(11, 31)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(79, 13)
    Me.Label2.TabIndex = 9
    Me.Label2.Text = "Funding Stage:"
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(11, 9)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(79, 13)
    Me.Label1.TabIndex = 8
    Me.Label1.Text = "Business Type:"
    '
    'StatusStrip1
    '
    Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
    Me.StatusStrip1.Location = New System.Drawing.Point(0, 455)
    Me.StatusStrip1.Name = "StatusStrip1"
    Me.StatusStrip1.Size = New System.Drawing.Size(214, 22)
    Me.StatusStrip1.SizingGrip = False
    Me.StatusStrip1.TabIndex = 3
    Me.StatusStrip1.Text = "StatusStrip1"
    '
    'ToolStripStatusLabel1
    '
    Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
    Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
    '
    'FlowLayoutPanel1
    '
    Me.FlowLayoutPanel1.AutoScroll = True
    Me.FlowLayoutPanel1.BackColor = System.Drawing.SystemColors.Window
    Me.FlowLayoutPanel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.FlowLayoutPanel1.Controls.Add(Me.LabelName)
    Me.FlowLayoutPanel1.Controls.Add(Me.LabelAddress1)
    Me.FlowLayoutPanel1.Controls.Add(Me.LabelAddress2)
    Me.FlowLayoutPanel1.Controls.Add(Me.LabelLocation)
    Me.FlowLayoutPanel1.Controls.Add(Me.LabelPhone)
    Me.FlowLayoutPanel1.Controls.Add(Me.LabelFax)
    Me.FlowLayoutPanel1.Controls.Add(Me.LinkEmail)
    Me.FlowLayoutPanel1.Controls.Add(Me.LinkWeb)
    Me.FlowLayoutPanel1.Controls.Add(Me.LabelInvestment)
    Me.FlowLayoutPanel1.Controls.Add(Me.IndustryGroupBox)
    Me.FlowLayoutPanel1.Controls.Add(Me.StagesGroupBox)
    Me.FlowLayoutPanel1.Controls.Add(Me.LocationsGroupBox)
    Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
    Me.FlowLayoutPanel1.ForeColor = System.Drawing.SystemColors.WindowText
    Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
    Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
    Me.FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(3)
    Me.FlowLayoutPanel1.Size = New System.Drawing.Size(425, 477)
    Me.FlowLayoutPanel1.TabIndex = 0
    Me.FlowLayoutPanel1.WrapContents = False
    '
    'LabelName
    '
    Me.LabelName.AutoSize = True
    Me.LabelName.Location = New System.Drawing.Point(6, 6)
    Me.LabelName.Margin = New System.Windows.Forms.Padding(3)
    Me.LabelName.Name = "LabelName"
    Me.LabelName.Size = New System.Drawing.Size(35, 13)
    Me.LabelName.TabIndex = 0
    Me.LabelName.Text = "Name"
    '
    'LabelAddress1
    '
    Me.LabelAddress1.AutoSize = True
    Me.LabelAddress1.Location = New System.Drawing.Point(6, 25)
    Me.LabelAddress1.Margin = New System.Windows.Forms.Padding(3)
    Me.LabelAddress1.Name = "LabelAddress1"
    Me.LabelAddress1.Size = New System.Drawing.Size(51, 13)
    Me.LabelAddress1.TabIndex = 1
    Me.LabelAddress1.Text = "Address1"
    '
    'LabelAddress2
    '
    Me.LabelAddress2.AutoSize = True
    Me.LabelAddress2.Location = New System.Drawing.Point(6, 44)
    Me.LabelAddress2.Margin = New System.Windows.Forms.Padding(3)
    Me.LabelAddress2.Name = "LabelAddress2"
    Me.LabelAddress2.Size = New System.Drawing.Size(51, 13)
    Me.LabelAddress2.TabIndex = 2
    Me.LabelAddress2.Text = "Address2"
    '
    'LabelLocation
    '
    Me.LabelLocation.AutoSize = True
    Me.LabelLocation.Location = New System.Drawing.Point(6, 63)
    Me.LabelLocation.Margin = New System.Windows.Forms.Padding(3)
    Me.LabelLocation.Name = "LabelLocation"
    Me.LabelLocation.Size = New System.Drawing.Size(48, 13)
    Me.LabelLocation.TabIndex = 3
    Me.LabelLocation.Text = "Location"
    '
    'LabelPhone
    '
    Me.LabelPhone.AutoSize = True
    Me.LabelPhone.Location = New System.Drawing.Point(6, 82)
    Me.LabelPhone.Margin = New System.Windows.Forms.Padding(3)
    Me.LabelPhone.Name = "LabelPhone"
    Me.LabelPhone.Size = New System.Drawing.Size(38, 13)
    Me.LabelPhone.TabIndex = 4
    Me.LabelPhone.Text = "Phone"
    '
    'LabelFax
    '
    Me.LabelFax.AutoSize = True
    Me.LabelFax.Location = New System.Drawing.Point(6, 101)
    Me.LabelFax.Margin = New System.Windows.Forms.Padding(3)
    Me.LabelFax.Name = "LabelFax"
    Me.LabelFax.Size = New System.Drawing.Size(24, 13)
    Me.LabelFax.TabIndex = 5
    Me.LabelFax.Text = "Fax"
    '
    'LinkEmail
    '
    Me.LinkEmail.AutoSize = True
    Me.LinkEmail.Location = New System.Drawing.Point(6, 120)
    Me.LinkEmail.Margin = New System.Windows.Forms.Padding(3)
    Me.LinkEmail.Name = "LinkEmail"
    Me.LinkEmail.Size = New System.Drawing.Size(52, 13)
    Me.LinkEmail.TabIndex = 7
    Me.LinkEmail.TabStop = True
    Me.LinkEmail.Text = "LinkEmail"
    '
    'LinkWeb
    '
    Me.LinkWeb.AutoSize = True
    Me.LinkWeb.Location = New System.Drawing.Point(6, 139)
    Me.LinkWeb.Margin = New System.Windows.Forms.Padding(3)
    Me.LinkWeb.Name = "LinkWeb"
    Me.LinkWeb.Size = New System.Drawing.Size(50, 13)
    Me.LinkWeb.TabIndex = 8
    Me.LinkWeb.TabStop = True
    Me.LinkWeb.Text = "LinkWeb"
    '
    'LabelInvestment
    '
    Me.LabelInvestment.AutoSize = True
    Me.LabelInvestment.Location = New System.Drawing.Point(6, 158)
    Me.LabelInvestment.Margin = New System.Windows.Forms.Padding(3)
    Me.LabelInvestment.Name = "LabelInvestment"
    Me.LabelInvestment.Size = New System.Drawing.Size(59, 13)
    Me.LabelInvestment.TabIndex = 9
    Me.LabelInvestment.Text = "Investment"
    '
    'IndustryGroupBox
    '
    Me.IndustryGroupBox.Controls.Add(Me.IndustryPanel)
    Me.IndustryGroupBox.Location = New System.Drawing.Point(6, 177)
    Me.IndustryGroupBox.Name = "IndustryGroupBox"
    Me.IndustryGroupBox.Size = New System.Drawing.Size(294, 100)
    Me.IndustryGroupBox.TabIndex = 10
    Me.IndustryGroupBox.TabStop = False
    Me.IndustryGroupBox.Text = "Business Types"
    '
    'IndustryPanel
    '
    Me.IndustryPanel.AutoScroll = True
    Me.IndustryPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.IndustryPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
    Me.IndustryPanel.Location = New System.Drawing.Point(3, 16)
    Me.IndustryPanel.Name = "IndustryPanel"
    Me.IndustryPanel.Size = New System.Drawing.Size(288, 81)
    Me.IndustryPanel.TabIndex = 0
    Me.IndustryPanel.WrapContents = False
    '
    'StagesGroupBox
    '
    Me.StagesGroupBox.Controls.Add(Me.StagesPanel)
    Me.StagesGroupBox.Location = New System.Drawing.Point(6, 283)
    Me.StagesGroupBox.Name = "StagesGroupBox"
    Me.StagesGroupBox.Size = New System.Drawing.Size(291, 100)
    Me.StagesGroupBox.TabIndex = 11
    Me.StagesGroupBox.TabStop = False
    Me.StagesGroupBox.Text = "Funding Stages"
    '
    'StagesPanel
    '
    Me.StagesPanel.AutoScroll = True
    Me.StagesPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.StagesPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
    Me.StagesPanel.Location = New System.Drawing.Point(3, 16)
    Me.StagesPanel.Name = "StagesPanel"
    Me.StagesPanel.Size = New System.Drawing.Size(285, 81)
    Me.StagesPanel.TabIndex = 0
    Me.StagesPanel.WrapContents = False
    '
    'LocationsGroupBox
    '
    Me.LocationsGroupBox.Controls.Add(Me.LocationsPanel)
    Me.LocationsGroupBox.Location = New System.Drawing.Point(6, 389)
    Me.LocationsGroupBox.Name = "LocationsGroupBox"
    Me.LocationsGroupBox.Size = New System.Drawing.Size(288, 100)
    Me.LocationsGroupBox.TabIndex = 12
    Me.LocationsGroupBox.TabStop = False
    Me.LocationsGroupBox.Text = "Locations"
    '
    'LocationsPanel
    '
    Me.LocationsPanel.AutoScroll = True
    Me.LocationsPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.LocationsPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
    Me.LocationsPanel.Location = New System.Drawing.Point(3, 16)
    Me.LocationsPanel.Name = "LocationsPanel"
    Me.LocationsPanel.Size = New System.Drawing.Size(282, 81)
    Me.LocationsPanel.TabIndex = 0
    Me.LocationsPanel.WrapContents = False
    '
    'FormMain
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(643, 477)
    Me.Controls.Add(Me.SplitContainer1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "FormMain"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "Venture Capital Browser"
    Me.SplitContainer1.Panel1.ResumeLayout(False)
    Me.SplitContainer1.Panel1.PerformLayout()
    Me.SplitContainer1.Panel2.ResumeLayout(False)
    Me.SplitContainer1.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    Me.Panel1.PerformLayout()
    Me.StatusStrip1.ResumeLayout(False)
    Me.StatusStrip1.PerformLayout()
    Me.FlowLayoutPanel1.ResumeLayout(False)
    Me.FlowLayoutPanel1.PerformLayout()
    Me.IndustryGroupBox.ResumeLayout(False)
    Me.StagesGroupBox.ResumeLayout(False)
    Me.LocationsGroupBox.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
  Friend WithEvents ListView1 As System.Windows.Forms.ListView
  Friend WithEvents Company As System.Windows.Forms.ColumnHeader
  Friend WithEvents City As System.Windows.Forms.ColumnHeader
  Friend WithEvents State As System.Windows.Forms.ColumnHeader
  Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
  Friend WithEvents LabelName As System.Windows.Forms.Label
  Friend WithEvents LabelAddress1 As System.Windows.Forms.Label
  Friend WithEvents LabelAddress2 As System.Windows.Forms.Label
  Friend WithEvents LabelLocation As System.Windows.Forms.Label
  Friend WithEvents LabelPhone As System.Windows.Forms.Label
  Friend WithEvents LabelFax As System.Windows.Forms.Label
  Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
  Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
  Friend WithEvents LinkEmail As System.Windows.Forms.LinkLabel
  Friend WithEvents LinkWeb As System.Windows.Forms.LinkLabel
  Friend WithEvents Panel1 As Panel
  Friend WithEvents ComboBoxFundingNeeds As ComboBox
  Friend WithEvents ComboBoxLocation As ComboBox
  Friend WithEvents ComboBoxFundingStage As ComboBox
  Friend WithEvents ComboBoxBusinessIndustry As ComboBox
  Friend WithEvents Label4 As Label
  Friend WithEvents Label3 As Label
  Friend WithEvents Label2 As Label
  Friend WithEvents Label1 As Label
  Friend WithEvents LabelInvestment As Label
  Friend WithEvents IndustryGroupBox As GroupBox
  Friend WithEvents IndustryPanel As FlowLayoutPanel
  Friend WithEvents StagesGroupBox As GroupBox
  Friend WithEvents StagesPanel As FlowLayoutPanel
  Friend WithEvents LocationsGroupBox As GroupBox
  Friend WithEvents LocationsPanel As FlowLayoutPanel
End Class
