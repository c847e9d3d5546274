Partial Class Desktop
    Inherits System.Windows.Forms.Form

    Friend WithEvents ResourcesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DesktopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemOptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Help_ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Help_IndexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Help_SearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpgradeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Mru1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mru2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mru3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mru4ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MruToolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TasksToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TaskWizard As Renvetro.Core.Windows.Desktop.TaskWizard
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents MainPanel As Renvetro.GUI.RoundedRectangle
    Friend WithEvents AlternateViewsTabStrip As Renvetro.Views.DNB.AlternateViewsTabStrip
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents WizardView As Renvetro.Wizard.WizardView
    Friend WithEvents NavigationToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents BackToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NextToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents FullScreenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatusDropDown As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents CompleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InProgressToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NotStartedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitCollapser1 As Renvetro.Core.Windows.Desktop.SplitCollapser
    Friend WithEvents AllItems As Renvetro.Outline.AllItems
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DocumentOutline As Renvetro.Outline.DocumentOutline
    Friend WithEvents Header As DevComponents.DotNetBar.ExpandablePanel
    Friend WithEvents NotesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HowDoIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuggestionTimer As System.Windows.Forms.Timer

End Class
