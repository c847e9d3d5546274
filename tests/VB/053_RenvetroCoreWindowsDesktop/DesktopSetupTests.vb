Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

<Collection("Wizard windows")>
Public Class DesktopSetupTests

    Private Shared Function Desktop() As Renvetro.Core.Windows.Desktop.Desktop
        Return StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
    End Function

    ''' <summary>
    ''' The setting is looked up again on each call, through the desktop's current document, so it
    ''' reflects whatever document is open at that moment.
    ''' </summary>
    Private Shared Function AnnualDetail() As Renvetro.Data.SettingItem
        Return Desktop().DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups("PlanSettings")("AnnualDetail")
    End Function

    ' From the program's start: Setup on the toolbar opens the plan's setup window on the new
    ' plan; the annual detail chosen there is kept in the plan's settings when the window finishes.
    <Fact>
    Public Sub SetupFromTheToolbarKeepsTheSettingChanged()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' The lambda finds the wizard window anew each time it is called, so it returns Nothing
        ' both before the wizard opens and after it closes.
        Dim Setup = Function() StartupTests.OpenForm(Of Renvetro.Wizard.WizardForm)()
        Dim Value As Object = Nothing, Modified As Boolean
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       ' The Setup button is found by its Name across every tool strip on the
                       ' desktop's controls. First throws if none has that name.
                       Dim Button = StartupTests.AllControls(Of ToolStrip)(Desktop()).SelectMany(Function(t) t.Items.OfType(Of ToolStripItem)).First(Function(i) i.Name = "IntroToolStripButton")
                       ' The click is posted so a modal wizard does not block this step.
                       Desktop().BeginInvoke(New MethodInvoker(AddressOf Button.PerformClick))
                       Return True
                   End Function,
                   Function()
                       ' The step waits until the wizard is open and its check box exists.
                       If Setup() Is Nothing OrElse ActivatorTests.Find(Of Renvetro.Views.Common.CheckBox)(Setup()) Is Nothing Then Return False
                       ActivatorTests.Find(Of Renvetro.Views.Common.CheckBox)(Setup()).Checked = True
                       ' The step counts as done only when ActivatorTests.Click reports True for
                       ' the Finish button.
                       Return ActivatorTests.Click(Setup(), "Finish")
                   End Function,
                   Function()
                       ' The setting is read only after the wizard window has gone.
                       If Setup() IsNot Nothing Then Return False
                       Value = AnnualDetail().Value
                       ' IsModified lives on SettingItemQualify, so the setting is cast to read
                       ' it.
                       Modified = CType(AnnualDetail(), Renvetro.Data.SettingItemQualify).IsModified
                       ' Closing the program is started from this step, and the last step answers
                       ' the prompt that follows.
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo)

        ' Value is an Object, so Equal compares it with the boxed True.
        Assert.Equal(True, Value)
        Assert.True(Modified)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' From the program's start: the table chosen in All Items' list of one type shows its page,
    ' and Tools, Options, Item opens the options of the table's data group.
    <Fact>
    Public Sub TableChosenInAllItemsOfItsTypeOpensItsPageAndOptionsFromTheMenu()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Shown As String = Nothing, Page As Object = Nothing
        Dim Options = Function() StartupTests.OpenForm(Of Renvetro.Data.Fenbetix.Windows.Forms.OptionsDialog)()
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Dim All = StartupTests.AllControls(Of Renvetro.Outline.AllItems)(Desktop()).First()
                       ' The outline chosen is the one other than Everything whose tree lists
                       ' Sales Forecast at its top level, which is the list of tables.
                       Dim Tables = All.Outlines.OfType(Of Renvetro.Outline.OutlineBase).First(Function(o) o IsNot All.Everything AndAlso StartupTests.AllControls(Of TreeView)(o).First().Nodes.Cast(Of TreeNode).Any(Function(n) n.Text = "Sales Forecast"))
                       ' Selecting that outline in the combo box makes All Items show the list of
                       ' that one type.
                       CType(StartupTests.AllControls(Of ToolStrip)(All).First().Items("OutlineToolStripComboBox"), ToolStripComboBox).SelectedItem = Tables
                       Dim Tree As TreeView = StartupTests.AllControls(Of TreeView)(Tables).First()
                       Tree.SelectedNode = Tree.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Sales Forecast")
                       ' The data item is taken from the desktop's current view, so choosing the
                       ' node must already have shown the table's page.
                       Page = CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage).DataItem
                       Dim Tools = StartupTests.AllControls(Of MenuStrip)(Desktop()).SelectMany(Function(m) m.Items.OfType(Of ToolStripMenuItem)).First(Function(i) i.Name = "ToolsToolStripMenuItem")
                       ' The Tools menu is opened so Enabled is read as the open menu shows it. If
                       ' the entry is still disabled, the step returns False and is tried again.
                       Tools.ShowDropDown()
                       Dim Item = CType(CType(Tools.DropDownItems("OptionsToolStripMenuItem"), ToolStripMenuItem).DropDownItems("ItemOptionsToolStripMenuItem"), ToolStripMenuItem)
                       If Not Item.Enabled Then Return False
                       ' The menu is closed before the click is posted.
                       Tools.HideDropDown()
                       Desktop().BeginInvoke(New MethodInvoker(AddressOf Item.PerformClick))
                       Return True
                   End Function,
                   Function()
                       If Options() Is Nothing Then Return False
                       ' The dialog's caption is recorded before it is closed.
                       Shown = Options().Text
                       Options().Close()
                       Return True
                   End Function, AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        Assert.Equal("Sales Forecast", CType(Page, Renvetro.Data.PlanItem).Title)
        Assert.Equal("Table Options", Shown)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
