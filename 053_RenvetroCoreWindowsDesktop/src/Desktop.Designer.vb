Partial Class Desktop
	Inherits System.Windows.Forms.Form

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Desktop))
		Me.ToolStrip = New System.Windows.Forms.ToolStrip
		Me.HomeToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.IntroToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.PrintToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.PrintPreviewToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.ReportsToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.SamplesToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
		Me.TasksToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.OutlineToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
		Me.ReviewToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.ResourcesToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.MenuStrip = New System.Windows.Forms.MenuStrip
		Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.SamplesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
		Me.HomeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.IntroToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
		Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.SaveAsTemplateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.SendToToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.EmailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.SaveToToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.SecurePlanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
		Me.BackupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.RestoreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
		Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.PrintDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.PrintToolStripSeparator = New System.Windows.Forms.ToolStripSeparator
		Me.PrintCurrentItemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.PrintPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
		Me.Mru1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.Mru2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.Mru3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.Mru4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.MruToolStripSeparator = New System.Windows.Forms.ToolStripSeparator
		Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
		Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.PasteSpecialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
		Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
		Me.PromoteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.DemoteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.MoveUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.MoveDownToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
		Me.FindToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ReplaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
		Me.PropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.NotesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.InsertToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolbarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.TasksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.OutlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.FullScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator
		Me.BackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.NextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.PrintingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.DesktopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ItemOptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator
		Me.SpellcheckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ThesaurusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ReviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator
		Me.UpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.TemplatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ResourcesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.Help_ContextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.Help_ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.Help_IndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.Help_SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator
		Me.RegisterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.UpgradeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator
		Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.HowDoIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
		Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
		Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
		Me.TaskWizard = New Renvetro.Core.Windows.Desktop.TaskWizard
		Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
		Me.MainPanel = New Renvetro.GUI.RoundedRectangle
		Me.AlternateViewsTabStrip = New Renvetro.Views.DNB.AlternateViewsTabStrip
		Me.LabelTitle = New System.Windows.Forms.Label
		Me.WizardView = New Renvetro.Wizard.WizardView
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.NavigationToolStrip = New System.Windows.Forms.ToolStrip
		Me.BackToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
		Me.NextToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.FullScreenToolStripButton = New System.Windows.Forms.ToolStripButton
		Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator
		Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator
		Me.StatusDropDown = New System.Windows.Forms.ToolStripDropDownButton
		Me.CompleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.InProgressToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.NotStartedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.SplitCollapser1 = New Renvetro.Core.Windows.Desktop.SplitCollapser
		Me.DocumentOutline = New Renvetro.Outline.DocumentOutline
		Me.Header = New DevComponents.DotNetBar.ExpandablePanel
		Me.AllItems = New Renvetro.Outline.AllItems
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.SuggestionTimer = New System.Windows.Forms.Timer(Me.components)
		Me.ToolStrip.SuspendLayout()
		Me.MenuStrip.SuspendLayout()
		Me.SplitContainer1.Panel1.SuspendLayout()
		Me.SplitContainer1.Panel2.SuspendLayout()
		Me.SplitContainer1.SuspendLayout()
		Me.SplitContainer2.Panel1.SuspendLayout()
		Me.SplitContainer2.Panel2.SuspendLayout()
		Me.SplitContainer2.SuspendLayout()
		Me.MainPanel.SuspendLayout()
		Me.NavigationToolStrip.SuspendLayout()
		Me.SplitCollapser1.Panel1.SuspendLayout()
		Me.SplitCollapser1.Panel2.SuspendLayout()
		Me.SuspendLayout()
		'
		'ToolStrip
		'
		Me.ToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
		Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HomeToolStripButton, Me.IntroToolStripButton, Me.SaveToolStripButton, Me.PrintToolStripButton, Me.PrintPreviewToolStripButton, Me.ReportsToolStripButton, Me.SamplesToolStripButton, Me.ToolStripSeparator1, Me.TasksToolStripButton, Me.OutlineToolStripButton, Me.ToolStripSeparator2, Me.ReviewToolStripButton, Me.ResourcesToolStripButton})
		Me.ToolStrip.Location = New System.Drawing.Point(3, 24)
		Me.ToolStrip.Name = "ToolStrip"
		Me.ToolStrip.Padding = New System.Windows.Forms.Padding(0)
		Me.ToolStrip.Size = New System.Drawing.Size(955, 46)
		Me.ToolStrip.TabIndex = 16
		Me.ToolStrip.Text = "ToolStrip"
		'
		'HomeToolStripButton
		'
		Me.HomeToolStripButton.Image = CType(resources.GetObject("HomeToolStripButton.Image"), System.Drawing.Image)
		Me.HomeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.HomeToolStripButton.Name = "HomeToolStripButton"
		Me.HomeToolStripButton.Size = New System.Drawing.Size(44, 43)
		Me.HomeToolStripButton.Text = "Home"
		Me.HomeToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		'
		'IntroToolStripButton
		'
		Me.IntroToolStripButton.Image = CType(resources.GetObject("IntroToolStripButton.Image"), System.Drawing.Image)
		Me.IntroToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.IntroToolStripButton.Name = "IntroToolStripButton"
		Me.IntroToolStripButton.Size = New System.Drawing.Size(41, 43)
		Me.IntroToolStripButton.Text = "Setup"
		Me.IntroToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		'
		'SaveToolStripButton
		'
		Me.SaveToolStripButton.Image = CType(resources.GetObject("SaveToolStripButton.Image"), System.Drawing.Image)
		Me.SaveToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.SaveToolStripButton.Name = "SaveToolStripButton"
		Me.SaveToolStripButton.Size = New System.Drawing.Size(35, 43)
		Me.SaveToolStripButton.Text = "Save"
		Me.SaveToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		'
		'PrintToolStripButton
		'
		Me.PrintToolStripButton.Image = CType(resources.GetObject("PrintToolStripButton.Image"), System.Drawing.Image)
		Me.PrintToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.PrintToolStripButton.Name = "PrintToolStripButton"
		Me.PrintToolStripButton.Size = New System.Drawing.Size(36, 43)
		Me.PrintToolStripButton.Text = "Print"
		Me.PrintToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		'
		'PrintPreviewToolStripButton
		'
		Me.PrintPreviewToolStripButton.Image = CType(resources.GetObject("PrintPreviewToolStripButton.Image"), System.Drawing.Image)
		Me.PrintPreviewToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.PrintPreviewToolStripButton.Name = "PrintPreviewToolStripButton"
		Me.PrintPreviewToolStripButton.Size = New System.Drawing.Size(80, 43)
		Me.PrintPreviewToolStripButton.Text = "Print Preview"
		Me.PrintPreviewToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		'
		'ReportsToolStripButton
		'
		Me.ReportsToolStripButton.Image = CType(resources.GetObject("ReportsToolStripButton.Image"), System.Drawing.Image)
		Me.ReportsToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.ReportsToolStripButton.Name = "ReportsToolStripButton"
		Me.ReportsToolStripButton.Size = New System.Drawing.Size(51, 43)
		Me.ReportsToolStripButton.Text = "Reports"
		Me.ReportsToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		'
		'SamplesToolStripButton
		'
		Me.SamplesToolStripButton.Image = CType(resources.GetObject("SamplesToolStripButton.Image"), System.Drawing.Image)
		Me.SamplesToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.SamplesToolStripButton.Name = "SamplesToolStripButton"
		Me.SamplesToolStripButton.Size = New System.Drawing.Size(55, 43)
		Me.SamplesToolStripButton.Text = "Samples"
		Me.SamplesToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		'
		'ToolStripSeparator1
		'
		Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
		Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 46)
		'
		'TasksToolStripButton
		'
		Me.TasksToolStripButton.CheckOnClick = True
		Me.TasksToolStripButton.Image = CType(resources.GetObject("TasksToolStripButton.Image"), System.Drawing.Image)
		Me.TasksToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.TasksToolStripButton.Name = "TasksToolStripButton"
		Me.TasksToolStripButton.Size = New System.Drawing.Size(40, 43)
		Me.TasksToolStripButton.Text = "Tasks"
		Me.TasksToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		'
		'OutlineToolStripButton
		'
		Me.OutlineToolStripButton.CheckOnClick = True
		Me.OutlineToolStripButton.Image = CType(resources.GetObject("OutlineToolStripButton.Image"), System.Drawing.Image)
		Me.OutlineToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.OutlineToolStripButton.Name = "OutlineToolStripButton"
		Me.OutlineToolStripButton.Size = New System.Drawing.Size(50, 43)
		Me.OutlineToolStripButton.Text = "Outline"
		Me.OutlineToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		'
		'ToolStripSeparator2
		'
		Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
		Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 46)
		'
		'ReviewToolStripButton
		'
		Me.ReviewToolStripButton.Image = CType(resources.GetObject("ReviewToolStripButton.Image"), System.Drawing.Image)
		Me.ReviewToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.ReviewToolStripButton.Name = "ReviewToolStripButton"
		Me.ReviewToolStripButton.Size = New System.Drawing.Size(48, 43)
		Me.ReviewToolStripButton.Text = "Review"
		Me.ReviewToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		'
		'ResourcesToolStripButton
		'
		Me.ResourcesToolStripButton.Image = CType(resources.GetObject("ResourcesToolStripButton.Image"), System.Drawing.Image)
		Me.ResourcesToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.ResourcesToolStripButton.Name = "ResourcesToolStripButton"
		Me.ResourcesToolStripButton.Size = New System.Drawing.Size(64, 43)
		Me.ResourcesToolStripButton.Text = "Resources"
		Me.ResourcesToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		'
		'MenuStrip
		'
		Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.InsertToolStripMenuItem, Me.ViewToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem, Me.HowDoIToolStripMenuItem})
		Me.MenuStrip.Location = New System.Drawing.Point(3, 0)
		Me.MenuStrip.Name = "MenuStrip"
		Me.MenuStrip.Size = New System.Drawing.Size(955, 24)
		Me.MenuStrip.TabIndex = 15
		Me.MenuStrip.Text = "MenuStrip1"
		'
		'FileToolStripMenuItem
		'
		Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.SamplesToolStripMenuItem, Me.ImportToolStripMenuItem, Me.ExportToolStripMenuItem, Me.ToolStripSeparator4, Me.HomeToolStripMenuItem, Me.IntroToolStripMenuItem, Me.ToolStripSeparator8, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.SaveAsTemplateToolStripMenuItem, Me.SendToToolStripMenuItem, Me.ToolStripSeparator6, Me.BackupToolStripMenuItem, Me.RestoreToolStripMenuItem, Me.ToolStripSeparator7, Me.PrintToolStripMenuItem, Me.PrintPreviewToolStripMenuItem, Me.ReportsToolStripMenuItem, Me.ToolStripSeparator5, Me.Mru1ToolStripMenuItem, Me.Mru2ToolStripMenuItem, Me.Mru3ToolStripMenuItem, Me.Mru4ToolStripMenuItem, Me.MruToolStripSeparator, Me.ExitToolStripMenuItem})
		Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
		Me.FileToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.None
		Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
		Me.FileToolStripMenuItem.Text = "&File"
		'
		'NewToolStripMenuItem
		'
		Me.NewToolStripMenuItem.Image = CType(resources.GetObject("NewToolStripMenuItem.Image"), System.Drawing.Image)
		Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
		Me.NewToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
		Me.NewToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.NewToolStripMenuItem.Text = "&New..."
		'
		'OpenToolStripMenuItem
		'
		Me.OpenToolStripMenuItem.Image = CType(resources.GetObject("OpenToolStripMenuItem.Image"), System.Drawing.Image)
		Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
		Me.OpenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
		Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.OpenToolStripMenuItem.Text = "&Open..."
		'
		'SamplesToolStripMenuItem
		'
		Me.SamplesToolStripMenuItem.Image = CType(resources.GetObject("SamplesToolStripMenuItem.Image"), System.Drawing.Image)
		Me.SamplesToolStripMenuItem.Name = "SamplesToolStripMenuItem"
		Me.SamplesToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.SamplesToolStripMenuItem.Text = "Samp&les"
		'
		'ImportToolStripMenuItem
		'
		Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
		Me.ImportToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.ImportToolStripMenuItem.Text = "&Import..."
		'
		'ExportToolStripMenuItem
		'
		Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
		Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.ExportToolStripMenuItem.Text = "E&xport..."
		'
		'ToolStripSeparator4
		'
		Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
		Me.ToolStripSeparator4.Size = New System.Drawing.Size(173, 6)
		'
		'HomeToolStripMenuItem
		'
		Me.HomeToolStripMenuItem.Image = CType(resources.GetObject("HomeToolStripMenuItem.Image"), System.Drawing.Image)
		Me.HomeToolStripMenuItem.Name = "HomeToolStripMenuItem"
		Me.HomeToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.HomeToolStripMenuItem.Text = "&Home"
		'
		'IntroToolStripMenuItem
		'
		Me.IntroToolStripMenuItem.Image = CType(resources.GetObject("IntroToolStripMenuItem.Image"), System.Drawing.Image)
		Me.IntroToolStripMenuItem.Name = "IntroToolStripMenuItem"
		Me.IntroToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.IntroToolStripMenuItem.Text = "Pla&n Setup"
		'
		'ToolStripSeparator8
		'
		Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
		Me.ToolStripSeparator8.Size = New System.Drawing.Size(173, 6)
		'
		'SaveToolStripMenuItem
		'
		Me.SaveToolStripMenuItem.Image = CType(resources.GetObject("SaveToolStripMenuItem.Image"), System.Drawing.Image)
		Me.SaveToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
		Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
		Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
		Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.SaveToolStripMenuItem.Text = "&Save"
		'
		'SaveAsToolStripMenuItem
		'
		Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
		Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.SaveAsToolStripMenuItem.Text = "Save &As..."
		'
		'SaveAsTemplateToolStripMenuItem
		'
		Me.SaveAsTemplateToolStripMenuItem.Name = "SaveAsTemplateToolStripMenuItem"
		Me.SaveAsTemplateToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.SaveAsTemplateToolStripMenuItem.Text = "Save As &Template..."
		'
		'SendToToolStripMenuItem
		'
		Me.SendToToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EmailToolStripMenuItem, Me.SaveToToolStripMenuItem, Me.SecurePlanToolStripMenuItem})
		Me.SendToToolStripMenuItem.Name = "SendToToolStripMenuItem"
		Me.SendToToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.SendToToolStripMenuItem.Text = "Sen&d To"
		'
		'EmailToolStripMenuItem
		'
		Me.EmailToolStripMenuItem.Image = CType(resources.GetObject("EmailToolStripMenuItem.Image"), System.Drawing.Image)
		Me.EmailToolStripMenuItem.Name = "EmailToolStripMenuItem"
		Me.EmailToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
		Me.EmailToolStripMenuItem.Text = "&Email Recipient"
		'
		'SaveToToolStripMenuItem
		'
		Me.SaveToToolStripMenuItem.Name = "SaveToToolStripMenuItem"
		Me.SaveToToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
		Me.SaveToToolStripMenuItem.Text = "&File..."
		'
		'SecurePlanToolStripMenuItem
		'
		Me.SecurePlanToolStripMenuItem.Image = CType(resources.GetObject("SecurePlanToolStripMenuItem.Image"), System.Drawing.Image)
		Me.SecurePlanToolStripMenuItem.Name = "SecurePlanToolStripMenuItem"
		Me.SecurePlanToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
		Me.SecurePlanToolStripMenuItem.Text = "&PlanShare.example..."
		'
		'ToolStripSeparator6
		'
		Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
		Me.ToolStripSeparator6.Size = New System.Drawing.Size(173, 6)
		'
		'BackupToolStripMenuItem
		'
		Me.BackupToolStripMenuItem.Name = "BackupToolStripMenuItem"
		Me.BackupToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.BackupToolStripMenuItem.Text = "&Backup"
		'
		'RestoreToolStripMenuItem
		'
		Me.RestoreToolStripMenuItem.Name = "RestoreToolStripMenuItem"
		Me.RestoreToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.RestoreToolStripMenuItem.Text = "Rest&ore..."
		'
		'ToolStripSeparator7
		'
		Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
		Me.ToolStripSeparator7.Size = New System.Drawing.Size(173, 6)
		'
		'PrintToolStripMenuItem
		'
		Me.PrintToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrintDocumentToolStripMenuItem, Me.PrintToolStripSeparator, Me.PrintCurrentItemToolStripMenuItem})
		Me.PrintToolStripMenuItem.Image = CType(resources.GetObject("PrintToolStripMenuItem.Image"), System.Drawing.Image)
		Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
		Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.PrintToolStripMenuItem.Text = "&Print"
		'
		'PrintDocumentToolStripMenuItem
		'
		Me.PrintDocumentToolStripMenuItem.Name = "PrintDocumentToolStripMenuItem"
		Me.PrintDocumentToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
		Me.PrintDocumentToolStripMenuItem.Text = "&Document..."
		'
		'PrintToolStripSeparator
		'
		Me.PrintToolStripSeparator.Name = "PrintToolStripSeparator"
		Me.PrintToolStripSeparator.Size = New System.Drawing.Size(136, 6)
		'
		'PrintCurrentItemToolStripMenuItem
		'
		Me.PrintCurrentItemToolStripMenuItem.Name = "PrintCurrentItemToolStripMenuItem"
		Me.PrintCurrentItemToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
		Me.PrintCurrentItemToolStripMenuItem.Text = "CurrentItem"
		'
		'PrintPreviewToolStripMenuItem
		'
		Me.PrintPreviewToolStripMenuItem.Image = CType(resources.GetObject("PrintPreviewToolStripMenuItem.Image"), System.Drawing.Image)
		Me.PrintPreviewToolStripMenuItem.Name = "PrintPreviewToolStripMenuItem"
		Me.PrintPreviewToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.PrintPreviewToolStripMenuItem.Text = "Print Pre&view"
		'
		'ReportsToolStripMenuItem
		'
		Me.ReportsToolStripMenuItem.Image = CType(resources.GetObject("ReportsToolStripMenuItem.Image"), System.Drawing.Image)
		Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
		Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.ReportsToolStripMenuItem.Text = "&Reports"
		'
		'ToolStripSeparator5
		'
		Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
		Me.ToolStripSeparator5.Size = New System.Drawing.Size(173, 6)
		'
		'Mru1ToolStripMenuItem
		'
		Me.Mru1ToolStripMenuItem.Name = "Mru1ToolStripMenuItem"
		Me.Mru1ToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.Mru1ToolStripMenuItem.Text = "&1 Mru1"
		'
		'Mru2ToolStripMenuItem
		'
		Me.Mru2ToolStripMenuItem.Name = "Mru2ToolStripMenuItem"
		Me.Mru2ToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.Mru2ToolStripMenuItem.Text = "&2 Mru2"
		'
		'Mru3ToolStripMenuItem
		'
		Me.Mru3ToolStripMenuItem.Name = "Mru3ToolStripMenuItem"
		Me.Mru3ToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.Mru3ToolStripMenuItem.Text = "&3 Mru3"
		'
		'Mru4ToolStripMenuItem
		'
		Me.Mru4ToolStripMenuItem.Name = "Mru4ToolStripMenuItem"
		Me.Mru4ToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.Mru4ToolStripMenuItem.Text = "&4 Mru4"
		'
		'MruToolStripSeparator
		'
		Me.MruToolStripSeparator.Name = "MruToolStripSeparator"
		Me.MruToolStripSeparator.Size = New System.Drawing.Size(173, 6)
		'
		'ExitToolStripMenuItem
		'
		Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
		Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
		Me.ExitToolStripMenuItem.Text = "E&xit"
		'
		'EditToolStripMenuItem
		'
		Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.ToolStripSeparator9, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.PasteSpecialToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ToolStripSeparator10, Me.RenameToolStripMenuItem, Me.SelectAllToolStripMenuItem, Me.ToolStripSeparator11, Me.PromoteToolStripMenuItem, Me.DemoteToolStripMenuItem, Me.MoveUpToolStripMenuItem, Me.MoveDownToolStripMenuItem, Me.ToolStripSeparator12, Me.FindToolStripMenuItem, Me.ReplaceToolStripMenuItem, Me.ToolStripSeparator13, Me.PropertiesToolStripMenuItem, Me.NotesToolStripMenuItem})
		Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
		Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
		Me.EditToolStripMenuItem.Text = "&Edit"
		'
		'UndoToolStripMenuItem
		'
		Me.UndoToolStripMenuItem.Image = CType(resources.GetObject("UndoToolStripMenuItem.Image"), System.Drawing.Image)
		Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
		Me.UndoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
		Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.UndoToolStripMenuItem.Text = "&Undo"
		'
		'RedoToolStripMenuItem
		'
		Me.RedoToolStripMenuItem.Image = CType(resources.GetObject("RedoToolStripMenuItem.Image"), System.Drawing.Image)
		Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
		Me.RedoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
		Me.RedoToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.RedoToolStripMenuItem.Text = "&Redo"
		'
		'ToolStripSeparator9
		'
		Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
		Me.ToolStripSeparator9.Size = New System.Drawing.Size(164, 6)
		'
		'CutToolStripMenuItem
		'
		Me.CutToolStripMenuItem.Image = CType(resources.GetObject("CutToolStripMenuItem.Image"), System.Drawing.Image)
		Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
		Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
		Me.CutToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.CutToolStripMenuItem.Text = "Cu&t"
		'
		'CopyToolStripMenuItem
		'
		Me.CopyToolStripMenuItem.Image = CType(resources.GetObject("CopyToolStripMenuItem.Image"), System.Drawing.Image)
		Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
		Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
		Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.CopyToolStripMenuItem.Text = "&Copy"
		'
		'PasteToolStripMenuItem
		'
		Me.PasteToolStripMenuItem.Image = CType(resources.GetObject("PasteToolStripMenuItem.Image"), System.Drawing.Image)
		Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
		Me.PasteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
		Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.PasteToolStripMenuItem.Text = "&Paste"
		'
		'PasteSpecialToolStripMenuItem
		'
		Me.PasteSpecialToolStripMenuItem.Name = "PasteSpecialToolStripMenuItem"
		Me.PasteSpecialToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.PasteSpecialToolStripMenuItem.Text = "Paste &Special..."
		'
		'DeleteToolStripMenuItem
		'
		Me.DeleteToolStripMenuItem.Image = CType(resources.GetObject("DeleteToolStripMenuItem.Image"), System.Drawing.Image)
		Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
		Me.DeleteToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
		Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.DeleteToolStripMenuItem.Text = "&Delete"
		'
		'ToolStripSeparator10
		'
		Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
		Me.ToolStripSeparator10.Size = New System.Drawing.Size(164, 6)
		'
		'RenameToolStripMenuItem
		'
		Me.RenameToolStripMenuItem.Image = CType(resources.GetObject("RenameToolStripMenuItem.Image"), System.Drawing.Image)
		Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
		Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.RenameToolStripMenuItem.Text = "Re&name"
		'
		'SelectAllToolStripMenuItem
		'
		Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
		Me.SelectAllToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
		Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.SelectAllToolStripMenuItem.Text = "Select A&ll"
		'
		'ToolStripSeparator11
		'
		Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
		Me.ToolStripSeparator11.Size = New System.Drawing.Size(164, 6)
		'
		'PromoteToolStripMenuItem
		'
		Me.PromoteToolStripMenuItem.Image = CType(resources.GetObject("PromoteToolStripMenuItem.Image"), System.Drawing.Image)
		Me.PromoteToolStripMenuItem.Name = "PromoteToolStripMenuItem"
		Me.PromoteToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.PromoteToolStripMenuItem.Text = "Promote"
		'
		'DemoteToolStripMenuItem
		'
		Me.DemoteToolStripMenuItem.Image = CType(resources.GetObject("DemoteToolStripMenuItem.Image"), System.Drawing.Image)
		Me.DemoteToolStripMenuItem.Name = "DemoteToolStripMenuItem"
		Me.DemoteToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.DemoteToolStripMenuItem.Text = "Demote"
		'
		'MoveUpToolStripMenuItem
		'
		Me.MoveUpToolStripMenuItem.Image = CType(resources.GetObject("MoveUpToolStripMenuItem.Image"), System.Drawing.Image)
		Me.MoveUpToolStripMenuItem.Name = "MoveUpToolStripMenuItem"
		Me.MoveUpToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.MoveUpToolStripMenuItem.Text = "Move Up"
		'
		'MoveDownToolStripMenuItem
		'
		Me.MoveDownToolStripMenuItem.Image = CType(resources.GetObject("MoveDownToolStripMenuItem.Image"), System.Drawing.Image)
		Me.MoveDownToolStripMenuItem.Name = "MoveDownToolStripMenuItem"
		Me.MoveDownToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.MoveDownToolStripMenuItem.Text = "Move Down"
		'
		'ToolStripSeparator12
		'
		Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
		Me.ToolStripSeparator12.Size = New System.Drawing.Size(164, 6)
		'
		'FindToolStripMenuItem
		'
		Me.FindToolStripMenuItem.Image = CType(resources.GetObject("FindToolStripMenuItem.Image"), System.Drawing.Image)
		Me.FindToolStripMenuItem.Name = "FindToolStripMenuItem"
		Me.FindToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
		Me.FindToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.FindToolStripMenuItem.Text = "&Find..."
		'
		'ReplaceToolStripMenuItem
		'
		Me.ReplaceToolStripMenuItem.Name = "ReplaceToolStripMenuItem"
		Me.ReplaceToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
		Me.ReplaceToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.ReplaceToolStripMenuItem.Text = "R&eplace..."
		'
		'ToolStripSeparator13
		'
		Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
		Me.ToolStripSeparator13.Size = New System.Drawing.Size(164, 6)
		'
		'PropertiesToolStripMenuItem
		'
		Me.PropertiesToolStripMenuItem.Image = CType(resources.GetObject("PropertiesToolStripMenuItem.Image"), System.Drawing.Image)
		Me.PropertiesToolStripMenuItem.Name = "PropertiesToolStripMenuItem"
		Me.PropertiesToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.PropertiesToolStripMenuItem.Text = "Pr&operties"
		'
		'NotesToolStripMenuItem
		'
		Me.NotesToolStripMenuItem.Image = CType(resources.GetObject("NotesToolStripMenuItem.Image"), System.Drawing.Image)
		Me.NotesToolStripMenuItem.Name = "NotesToolStripMenuItem"
		Me.NotesToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
		Me.NotesToolStripMenuItem.Text = "Notes"
		'
		'InsertToolStripMenuItem
		'
		Me.InsertToolStripMenuItem.Name = "InsertToolStripMenuItem"
		Me.InsertToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
		Me.InsertToolStripMenuItem.Text = "&Insert"
		'
		'ViewToolStripMenuItem
		'
		Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolbarToolStripMenuItem, Me.TasksToolStripMenuItem, Me.OutlineToolStripMenuItem, Me.FullScreenToolStripMenuItem, Me.ToolStripSeparator20, Me.BackToolStripMenuItem, Me.NextToolStripMenuItem})
		Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
		Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
		Me.ViewToolStripMenuItem.Text = "&View"
		'
		'ToolbarToolStripMenuItem
		'
		Me.ToolbarToolStripMenuItem.Checked = True
		Me.ToolbarToolStripMenuItem.CheckOnClick = True
		Me.ToolbarToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
		Me.ToolbarToolStripMenuItem.Name = "ToolbarToolStripMenuItem"
		Me.ToolbarToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
		Me.ToolbarToolStripMenuItem.Text = "Tool&bar"
		'
		'TasksToolStripMenuItem
		'
		Me.TasksToolStripMenuItem.Checked = True
		Me.TasksToolStripMenuItem.CheckOnClick = True
		Me.TasksToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
		Me.TasksToolStripMenuItem.Name = "TasksToolStripMenuItem"
		Me.TasksToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
		Me.TasksToolStripMenuItem.Text = "&Tasks"
		'
		'OutlineToolStripMenuItem
		'
		Me.OutlineToolStripMenuItem.CheckOnClick = True
		Me.OutlineToolStripMenuItem.Name = "OutlineToolStripMenuItem"
		Me.OutlineToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
		Me.OutlineToolStripMenuItem.Text = "&Outline"
		'
		'FullScreenToolStripMenuItem
		'
		Me.FullScreenToolStripMenuItem.CheckOnClick = True
		Me.FullScreenToolStripMenuItem.Name = "FullScreenToolStripMenuItem"
		Me.FullScreenToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2
		Me.FullScreenToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
		Me.FullScreenToolStripMenuItem.Text = "&Full Screen"
		'
		'ToolStripSeparator20
		'
		Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
		Me.ToolStripSeparator20.Size = New System.Drawing.Size(193, 6)
		'
		'BackToolStripMenuItem
		'
		Me.BackToolStripMenuItem.Image = CType(resources.GetObject("BackToolStripMenuItem.Image"), System.Drawing.Image)
		Me.BackToolStripMenuItem.Name = "BackToolStripMenuItem"
		Me.BackToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Left), System.Windows.Forms.Keys)
		Me.BackToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
		Me.BackToolStripMenuItem.Text = "&Previous Task"
		'
		'NextToolStripMenuItem
		'
		Me.NextToolStripMenuItem.Image = CType(resources.GetObject("NextToolStripMenuItem.Image"), System.Drawing.Image)
		Me.NextToolStripMenuItem.Name = "NextToolStripMenuItem"
		Me.NextToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Right), System.Windows.Forms.Keys)
		Me.NextToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
		Me.NextToolStripMenuItem.Text = "&Next Task"
		'
		'ToolsToolStripMenuItem
		'
		Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem, Me.ToolStripSeparator21, Me.SpellcheckToolStripMenuItem, Me.ThesaurusToolStripMenuItem, Me.ReviewToolStripMenuItem, Me.ToolStripSeparator22, Me.UpdatesToolStripMenuItem, Me.TemplatesToolStripMenuItem, Me.ResourcesToolStripMenuItem})
		Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
		Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
		Me.ToolsToolStripMenuItem.Text = "&Tools"
		'
		'OptionsToolStripMenuItem
		'
		Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrintingToolStripMenuItem, Me.DesktopToolStripMenuItem, Me.ItemOptionsToolStripMenuItem})
		Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
		Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
		Me.OptionsToolStripMenuItem.Text = "&Options"
		'
		'PrintingToolStripMenuItem
		'
		Me.PrintingToolStripMenuItem.Name = "PrintingToolStripMenuItem"
		Me.PrintingToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
		Me.PrintingToolStripMenuItem.Text = "&Printing"
		'
		'DesktopToolStripMenuItem
		'
		Me.DesktopToolStripMenuItem.Name = "DesktopToolStripMenuItem"
		Me.DesktopToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
		Me.DesktopToolStripMenuItem.Text = "&Desktop"
		'
		'ItemOptionsToolStripMenuItem
		'
		Me.ItemOptionsToolStripMenuItem.Name = "ItemOptionsToolStripMenuItem"
		Me.ItemOptionsToolStripMenuItem.Text = "&Item..."
		'
		'ToolStripSeparator21
		'
		Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
		Me.ToolStripSeparator21.Size = New System.Drawing.Size(177, 6)
		'
		'SpellcheckToolStripMenuItem
		'
		Me.SpellcheckToolStripMenuItem.Image = CType(resources.GetObject("SpellcheckToolStripMenuItem.Image"), System.Drawing.Image)
		Me.SpellcheckToolStripMenuItem.Name = "SpellcheckToolStripMenuItem"
		Me.SpellcheckToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F7
		Me.SpellcheckToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
		Me.SpellcheckToolStripMenuItem.Text = "&Spellcheck..."
		'
		'ThesaurusToolStripMenuItem
		'
		Me.ThesaurusToolStripMenuItem.Image = CType(resources.GetObject("ThesaurusToolStripMenuItem.Image"), System.Drawing.Image)
		Me.ThesaurusToolStripMenuItem.Name = "ThesaurusToolStripMenuItem"
		Me.ThesaurusToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
		Me.ThesaurusToolStripMenuItem.Text = "&Thesaurus..."
		'
		'ReviewToolStripMenuItem
		'
		Me.ReviewToolStripMenuItem.Name = "ReviewToolStripMenuItem"
		Me.ReviewToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
		Me.ReviewToolStripMenuItem.Text = "Re&view"
		'
		'ToolStripSeparator22
		'
		Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
		Me.ToolStripSeparator22.Size = New System.Drawing.Size(177, 6)
		'
		'UpdatesToolStripMenuItem
		'
		Me.UpdatesToolStripMenuItem.Name = "UpdatesToolStripMenuItem"
		Me.UpdatesToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
		Me.UpdatesToolStripMenuItem.Text = "Check for &Updates..."
		'
		'TemplatesToolStripMenuItem
		'
		Me.TemplatesToolStripMenuItem.Name = "TemplatesToolStripMenuItem"
		Me.TemplatesToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
		Me.TemplatesToolStripMenuItem.Text = "Tem&plates..."
		'
		'ResourcesToolStripMenuItem
		'
		Me.ResourcesToolStripMenuItem.Image = CType(resources.GetObject("ResourcesToolStripMenuItem.Image"), System.Drawing.Image)
		Me.ResourcesToolStripMenuItem.Name = "ResourcesToolStripMenuItem"
		Me.ResourcesToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
		Me.ResourcesToolStripMenuItem.Text = "&Resources"
		'
		'HelpToolStripMenuItem
		'
		Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Help_ContextToolStripMenuItem, Me.Help_ContentsToolStripMenuItem, Me.Help_IndexToolStripMenuItem, Me.Help_SearchToolStripMenuItem, Me.ToolStripSeparator23, Me.RegisterToolStripMenuItem, Me.UpgradeToolStripMenuItem, Me.ToolStripSeparator14, Me.AboutToolStripMenuItem})
		Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
		Me.HelpToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
		Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
		Me.HelpToolStripMenuItem.Text = "&Help"
		'
		'Help_ContextToolStripMenuItem
		'
		Me.Help_ContextToolStripMenuItem.Name = "Help_ContextToolStripMenuItem"
		Me.Help_ContextToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
		Me.Help_ContextToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
		Me.Help_ContextToolStripMenuItem.Text = "Context Help"
		Me.Help_ContextToolStripMenuItem.Visible = False
		'
		'Help_ContentsToolStripMenuItem
		'
		Me.Help_ContentsToolStripMenuItem.Image = CType(resources.GetObject("Help_ContentsToolStripMenuItem.Image"), System.Drawing.Image)
		Me.Help_ContentsToolStripMenuItem.Name = "Help_ContentsToolStripMenuItem"
		Me.Help_ContentsToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
		Me.Help_ContentsToolStripMenuItem.Text = "&Contents"
		'
		'Help_IndexToolStripMenuItem
		'
		Me.Help_IndexToolStripMenuItem.Name = "Help_IndexToolStripMenuItem"
		Me.Help_IndexToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
		Me.Help_IndexToolStripMenuItem.Text = "&Index"
		'
		'Help_SearchToolStripMenuItem
		'
		Me.Help_SearchToolStripMenuItem.Name = "Help_SearchToolStripMenuItem"
		Me.Help_SearchToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
		Me.Help_SearchToolStripMenuItem.Text = "&Search"
		'
		'ToolStripSeparator23
		'
		Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
		Me.ToolStripSeparator23.Size = New System.Drawing.Size(170, 6)
		'
		'RegisterToolStripMenuItem
		'
		Me.RegisterToolStripMenuItem.Name = "RegisterToolStripMenuItem"
		Me.RegisterToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
		Me.RegisterToolStripMenuItem.Text = "&Register..."
		'
		'UpgradeToolStripMenuItem
		'
		Me.UpgradeToolStripMenuItem.Name = "UpgradeToolStripMenuItem"
		Me.UpgradeToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
		Me.UpgradeToolStripMenuItem.Text = "&Upgrade Product..."
		'
		'ToolStripSeparator14
		'
		Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
		Me.ToolStripSeparator14.Size = New System.Drawing.Size(170, 6)
		'
		'AboutToolStripMenuItem
		'
		Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
		Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
		Me.AboutToolStripMenuItem.Text = "&About"
		'
		'HowDoIToolStripMenuItem
		'
		Me.HowDoIToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.HowDoIToolStripMenuItem.Image = CType(resources.GetObject("HowDoIToolStripMenuItem.Image"), System.Drawing.Image)
		Me.HowDoIToolStripMenuItem.Name = "HowDoIToolStripMenuItem"
		Me.HowDoIToolStripMenuItem.Size = New System.Drawing.Size(89, 20)
		Me.HowDoIToolStripMenuItem.Text = "How Do I?"
		'
		'SplitContainer1
		'
		Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.SplitContainer1.Location = New System.Drawing.Point(3, 73)
		Me.SplitContainer1.Name = "SplitContainer1"
		'
		'SplitContainer1.Panel1
		'
		Me.SplitContainer1.Panel1.Controls.Add(Me.TaskWizard)
		'
		'SplitContainer1.Panel2
		'
		Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
		Me.SplitContainer1.Size = New System.Drawing.Size(955, 563)
		Me.SplitContainer1.SplitterDistance = 231
		Me.SplitContainer1.TabIndex = 18
		'
		'TaskWizard
		'
		Me.TaskWizard.Bordercolor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
		Me.TaskWizard.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TaskWizard.Location = New System.Drawing.Point(0, 0)
		Me.TaskWizard.Margin = New System.Windows.Forms.Padding(0)
		Me.TaskWizard.Name = "TaskWizard"
		Me.TaskWizard.Size = New System.Drawing.Size(231, 563)
		Me.TaskWizard.TabIndex = 4
		'
		'SplitContainer2
		'
		Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
		Me.SplitContainer2.Name = "SplitContainer2"
		'
		'SplitContainer2.Panel1
		'
		Me.SplitContainer2.Panel1.Controls.Add(Me.MainPanel)
		Me.SplitContainer2.Panel1.Controls.Add(Me.AlternateViewsTabStrip)
		Me.SplitContainer2.Panel1.Controls.Add(Me.Panel2)
		Me.SplitContainer2.Panel1.Controls.Add(Me.NavigationToolStrip)
		'
		'SplitContainer2.Panel2
		'
		Me.SplitContainer2.Panel2.Controls.Add(Me.SplitCollapser1)
		Me.SplitContainer2.Size = New System.Drawing.Size(720, 563)
		Me.SplitContainer2.SplitterDistance = 509
		Me.SplitContainer2.TabIndex = 40
		'
		'MainPanel
		'
		Me.MainPanel.Border = True
		Me.MainPanel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
		Me.MainPanel.BorderSize = 1
		Me.MainPanel.Controls.Add(Me.LabelTitle)
		Me.MainPanel.Controls.Add(Me.WizardView)
		Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
		Me.MainPanel.ExpandedClientArea = False
		Me.MainPanel.FillColor = System.Drawing.Color.White
		Me.MainPanel.Location = New System.Drawing.Point(0, 0)
		Me.MainPanel.Name = "MainPanel"
		Me.MainPanel.Radius = 8
		Me.MainPanel.Shadow = False
		Me.MainPanel.ShadowPosition = System.Drawing.ContentAlignment.BottomLeft
		Me.MainPanel.ShadowSize = 8
		Me.MainPanel.Size = New System.Drawing.Size(509, 526)
		Me.MainPanel.TabIndex = 39
		Me.MainPanel.Text = "RoundedRectangle2"
		'
		'LabelTitle
		'
		Me.LabelTitle.AutoEllipsis = True
		Me.LabelTitle.BackColor = System.Drawing.Color.Transparent
		Me.LabelTitle.Location = New System.Drawing.Point(6, 6)
		Me.LabelTitle.Name = "LabelTitle"
		Me.LabelTitle.Size = New System.Drawing.Size(43, 13)
		Me.LabelTitle.TabIndex = 39
		Me.LabelTitle.Text = "Label1"
		'
		'WizardView
		'
		Me.WizardView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.WizardView.AutoScroll = True
		Me.WizardView.BackColor = System.Drawing.Color.White
		Me.WizardView.Location = New System.Drawing.Point(1, 6)
		Me.WizardView.Name = "WizardView"
		Me.WizardView.Navigator = Nothing
		Me.WizardView.Size = New System.Drawing.Size(507, 514)
		Me.WizardView.TabIndex = 31
		'
		'AlternateViewsTabStrip
		'
		Me.AlternateViewsTabStrip.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.AlternateViewsTabStrip.Location = New System.Drawing.Point(0, 504)
		Me.AlternateViewsTabStrip.Name = "AlternateViewsTabStrip"
		Me.AlternateViewsTabStrip.Size = New System.Drawing.Size(509, 22)
		Me.AlternateViewsTabStrip.Style = DevComponents.DotNetBar.eTabStripStyle.Office2007Dock
		Me.AlternateViewsTabStrip.TabIndex = 42
		Me.AlternateViewsTabStrip.Visible = False
		'
		'Panel2
		'
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel2.Location = New System.Drawing.Point(0, 526)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(509, 3)
		Me.Panel2.TabIndex = 41
		'
		'NavigationToolStrip
		'
		Me.NavigationToolStrip.AutoSize = False
		Me.NavigationToolStrip.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.NavigationToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.NavigationToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BackToolStripButton, Me.ToolStripSeparator3, Me.NextToolStripButton, Me.FullScreenToolStripButton, Me.ToolStripSeparator15, Me.ToolStripSeparator16, Me.StatusDropDown})
		Me.NavigationToolStrip.Location = New System.Drawing.Point(0, 529)
		Me.NavigationToolStrip.Name = "NavigationToolStrip"
		Me.NavigationToolStrip.Size = New System.Drawing.Size(509, 34)
		Me.NavigationToolStrip.TabIndex = 40
		Me.NavigationToolStrip.Text = "ToolStrip1"
		'
		'BackToolStripButton
		'
		Me.BackToolStripButton.Image = CType(resources.GetObject("BackToolStripButton.Image"), System.Drawing.Image)
		Me.BackToolStripButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BackToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.BackToolStripButton.Name = "BackToolStripButton"
		Me.BackToolStripButton.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
		Me.BackToolStripButton.Size = New System.Drawing.Size(105, 31)
		Me.BackToolStripButton.Text = "Previous Task"
		Me.BackToolStripButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'ToolStripSeparator3
		'
		Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
		Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 34)
		'
		'NextToolStripButton
		'
		Me.NextToolStripButton.Image = CType(resources.GetObject("NextToolStripButton.Image"), System.Drawing.Image)
		Me.NextToolStripButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.NextToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.NextToolStripButton.Name = "NextToolStripButton"
		Me.NextToolStripButton.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
		Me.NextToolStripButton.Size = New System.Drawing.Size(84, 31)
		Me.NextToolStripButton.Text = "Next Task"
		Me.NextToolStripButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.NextToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
		'
		'FullScreenToolStripButton
		'
		Me.FullScreenToolStripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.FullScreenToolStripButton.CheckOnClick = True
		Me.FullScreenToolStripButton.Image = CType(resources.GetObject("FullScreenToolStripButton.Image"), System.Drawing.Image)
		Me.FullScreenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.FullScreenToolStripButton.Name = "FullScreenToolStripButton"
		Me.FullScreenToolStripButton.Size = New System.Drawing.Size(84, 31)
		Me.FullScreenToolStripButton.Text = "Full Screen"
		'
		'ToolStripSeparator15
		'
		Me.ToolStripSeparator15.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
		Me.ToolStripSeparator15.Size = New System.Drawing.Size(6, 34)
		'
		'ToolStripSeparator16
		'
		Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
		Me.ToolStripSeparator16.Size = New System.Drawing.Size(6, 34)
		'
		'StatusDropDown
		'
		Me.StatusDropDown.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CompleteToolStripMenuItem, Me.InProgressToolStripMenuItem, Me.NotStartedToolStripMenuItem})
		Me.StatusDropDown.Image = CType(resources.GetObject("StatusDropDown.Image"), System.Drawing.Image)
		Me.StatusDropDown.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.StatusDropDown.Name = "StatusDropDown"
		Me.StatusDropDown.Size = New System.Drawing.Size(96, 31)
		Me.StatusDropDown.Text = "Not Started"
		'
		'CompleteToolStripMenuItem
		'
		Me.CompleteToolStripMenuItem.Image = CType(resources.GetObject("CompleteToolStripMenuItem.Image"), System.Drawing.Image)
		Me.CompleteToolStripMenuItem.Name = "CompleteToolStripMenuItem"
		Me.CompleteToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
		Me.CompleteToolStripMenuItem.Text = "Complete"
		'
		'InProgressToolStripMenuItem
		'
		Me.InProgressToolStripMenuItem.Image = CType(resources.GetObject("InProgressToolStripMenuItem.Image"), System.Drawing.Image)
		Me.InProgressToolStripMenuItem.Name = "InProgressToolStripMenuItem"
		Me.InProgressToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
		Me.InProgressToolStripMenuItem.Text = "In Progress"
		'
		'NotStartedToolStripMenuItem
		'
		Me.NotStartedToolStripMenuItem.Image = CType(resources.GetObject("NotStartedToolStripMenuItem.Image"), System.Drawing.Image)
		Me.NotStartedToolStripMenuItem.Name = "NotStartedToolStripMenuItem"
		Me.NotStartedToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
		Me.NotStartedToolStripMenuItem.Text = "Not Started"
		'
		'SplitCollapser1
		'
		Me.SplitCollapser1.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.SplitCollapser1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.SplitCollapser1.Location = New System.Drawing.Point(0, 0)
		Me.SplitCollapser1.Name = "SplitCollapser1"
		'
		'SplitCollapser1.Panel1
		'
		Me.SplitCollapser1.Panel1.Controls.Add(Me.DocumentOutline)
		Me.SplitCollapser1.Panel1.Controls.Add(Me.Header)
		'
		'SplitCollapser1.Panel2
		'
		Me.SplitCollapser1.Panel2.CanvasColor = System.Drawing.SystemColors.Control
		Me.SplitCollapser1.Panel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
		Me.SplitCollapser1.Panel2.Controls.Add(Me.AllItems)
		Me.SplitCollapser1.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.SplitCollapser1.Panel2.Location = New System.Drawing.Point(0, 0)
		Me.SplitCollapser1.Panel2.Name = "Panel2"
		Me.SplitCollapser1.Panel2.Size = New System.Drawing.Size(207, 132)
		Me.SplitCollapser1.Panel2.Style.Alignment = System.Drawing.StringAlignment.Center
		Me.SplitCollapser1.Panel2.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
		Me.SplitCollapser1.Panel2.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
		Me.SplitCollapser1.Panel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
		Me.SplitCollapser1.Panel2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
		Me.SplitCollapser1.Panel2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
		Me.SplitCollapser1.Panel2.Style.GradientAngle = 90
		Me.SplitCollapser1.Panel2.TabIndex = 0
		Me.SplitCollapser1.Panel2.TitleHeight = 34
		Me.SplitCollapser1.Panel2.TitleStyle.Alignment = System.Drawing.StringAlignment.Center
		Me.SplitCollapser1.Panel2.TitleStyle.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
		Me.SplitCollapser1.Panel2.TitleStyle.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
		Me.SplitCollapser1.Panel2.TitleStyle.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
		Me.SplitCollapser1.Panel2.TitleStyle.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
		Me.SplitCollapser1.Panel2.TitleStyle.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
		Me.SplitCollapser1.Panel2.TitleStyle.GradientAngle = 90
		Me.SplitCollapser1.Panel2.TitleText = "All Items"
		Me.SplitCollapser1.PanelSize = 135
		Me.SplitCollapser1.Size = New System.Drawing.Size(207, 563)
		Me.SplitCollapser1.TabIndex = 2
		'
		'DocumentOutline
		'
		Me.DocumentOutline.Dock = System.Windows.Forms.DockStyle.Fill
		Me.DocumentOutline.Location = New System.Drawing.Point(0, 26)
		Me.DocumentOutline.Name = "DocumentOutline"
		Me.DocumentOutline.Size = New System.Drawing.Size(207, 402)
		Me.DocumentOutline.TabIndex = 3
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
		Me.Header.Size = New System.Drawing.Size(207, 26)
		Me.Header.Style.Alignment = System.Drawing.StringAlignment.Center
		Me.Header.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
		Me.Header.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
		Me.Header.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
		Me.Header.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
		Me.Header.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
		Me.Header.Style.GradientAngle = 90
		Me.Header.TabIndex = 4
		Me.Header.TitleStyle.Alignment = System.Drawing.StringAlignment.Center
		Me.Header.TitleStyle.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
		Me.Header.TitleStyle.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
		Me.Header.TitleStyle.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
		Me.Header.TitleStyle.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
		Me.Header.TitleStyle.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
		Me.Header.TitleStyle.GradientAngle = 90
		Me.Header.TitleText = "Outline"
		'
		'AllItems
		'
		Me.AllItems.Dock = System.Windows.Forms.DockStyle.Fill
		Me.AllItems.Location = New System.Drawing.Point(0, 34)
		Me.AllItems.Name = "AllItems"
		Me.AllItems.Size = New System.Drawing.Size(207, 98)
		Me.AllItems.TabIndex = 3
		'
		'Panel1
		'
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel1.Location = New System.Drawing.Point(3, 70)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(955, 3)
		Me.Panel1.TabIndex = 19
		'
		'SuggestionTimer
		'
		Me.SuggestionTimer.Interval = 1000
		'
		'Desktop
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(961, 639)
		Me.Controls.Add(Me.SplitContainer1)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.ToolStrip)
		Me.Controls.Add(Me.MenuStrip)
		Me.Name = "Desktop"
		Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
		Me.Text = "Desktop"
		Me.ToolStrip.ResumeLayout(False)
		Me.ToolStrip.PerformLayout()
		Me.MenuStrip.ResumeLayout(False)
		Me.MenuStrip.PerformLayout()
		Me.SplitContainer1.Panel1.ResumeLayout(False)
		Me.SplitContainer1.Panel2.ResumeLayout(False)
		Me.SplitContainer1.ResumeLayout(False)
		Me.SplitContainer2.Panel1.ResumeLayout(False)
		Me.SplitContainer2.Panel2.ResumeLayout(False)
		Me.SplitContainer2.ResumeLayout(False)
		Me.MainPanel.ResumeLayout(False)
		Me.NavigationToolStrip.ResumeLayout(False)
		Me.NavigationToolStrip.PerformLayout()
		Me.SplitCollapser1.Panel1.ResumeLayout(False)
		Me.SplitCollapser1.Panel2.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
