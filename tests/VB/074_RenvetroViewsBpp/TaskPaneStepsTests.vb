Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Renvetro.Views.Bpp
Imports Xunit

''' <summary>
''' Shares the window tests' collection, so none of these runs alongside another form test.
''' </summary>
<Collection("Wizard windows")>
Public Class TaskPaneStepsTests

    ''' <summary>
    ''' The desktop is looked up again on every call, and it is Nothing until the program has shown
    ''' it.
    ''' </summary>
    Private Shared Function Desktop() As Renvetro.Core.Windows.Desktop.Desktop
        Return StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
    End Function

    ''' <summary>
    ''' Flattens the tree depth first, each node before its children, so First finds the earliest
    ''' match in that order.
    ''' </summary>
    Private Shared Function Nodes(ByVal Items As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return Items.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(Nodes(n.Nodes)))
    End Function

    ' Chooses the task pane's step with this title as its user's click does, and gives its page.
    Private Shared Function Choose(ByVal Title As String) As Control
        ' Uses the first TaskWizard on the desktop and its Treeview1.
        Dim Tree As TreeView = StartupTests.AllControls(Of Renvetro.Core.Windows.Desktop.TaskWizard)(Desktop()).First().Controls.Find("Treeview1", True).OfType(Of TreeView).First()
        Dim Node As TreeNode = Nodes(Tree.Nodes).First(Function(n) n.Text = Title)
        ' Raises BeforeSelect through the non-public OnBeforeSelect with TreeViewAction.ByMouse,
        ' the action a click reports, so the tree's handlers treat it as the user's choice.
        GetType(TreeView).GetMethod("OnBeforeSelect", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Tree, {New TreeViewCancelEventArgs(Node, False, TreeViewAction.ByMouse)})
        ' After the selection, the desktop's current view is the page of the chosen step.
        Return CType(Desktop().CurrentView, Control)
    End Function

    ' From the program's start: on a new plan, the task pane's Currency step changes the
    ' workbook's currency symbol and, on Next, the plan's setting, and an edit on its Sales Forecast Grid step reaches the table
    ' once the page is saved, as on closing.
    <Fact>
    Public Sub CurrencyAndForecastGridStepsChangeThePlansTable()
        ' Passing False makes a missing key no error. The key is removed before and after the test
        ' so that each run starts with no stored activation.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Symbols As String() = Nothing, Workbook As Renvetro.Tables.IWorkbook = Nothing
        ' No command-line arguments are given. StartupTests' StartsAPlan and AnswersNo are passed
        ' as steps around this test's own step.
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       ' Waits until the program has shown its desktop.
                       If Desktop() Is Nothing Then Return False
                       CType(Choose("Currency").Controls.Find("ComboBox1", True)(0), ComboBox).SelectedItem = "€"
                       ' The Next button is searched for by name across every ToolStrip on the
                       ' desktop. Clicking it carries the symbol into the plan's setting.
                       StartupTests.AllControls(Of ToolStrip)(Desktop()).SelectMany(Function(t) t.Items.OfType(Of ToolStripItem)).First(Function(i) i.Name = "NextToolStripButton").PerformClick()
                       Dim Grid As DataGridView = Choose("Sales Forecast Grid").Controls.Find("DataGridView1", True).OfType(Of DataGridView).First()
                       ' Grid row 0, cell 1 corresponds to db_sales row 1, cell 1, as the
                       ' assertion after the run shows. The value reaches the table only once the
                       ' page is saved.
                       Grid.Rows(0).Cells(1).Value = "52000"
                       Workbook = StartupTests.Workbook(Desktop())
                       ' The symbol is checked in three places: the workbook's property, the first
                       ' cell of PS_currencysymbol, and the CurrencySymbol setting of the
                       ' TableSettings group.
                       Symbols = {Workbook.CurrencySymbol, Workbook.GetRangeItem("PS_currencysymbol").Rows(0).Cells(0).Value,
                                  CStr(CType(Desktop().DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups("TableSettings")("CurrencySymbol"), Renvetro.Data.SettingItemQualify).Value)}
                       ' The workbook is kept so it can be read once the program has closed and
                       ' saved the page.
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo)

        Assert.Equal({"€", "€", "€"}, Symbols)
        ' Read after the run, once closing has saved the grid page.
        Assert.Equal(52000.0, CDbl(Workbook.GetRangeItem("db_sales").Rows(1).Cells(1).Value))
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' A value typed into the Sales Forecast Grid step and committed with Return
    ' reaches the workbook, and the program goes on.
    <Fact>
    Public Sub ForecastGridEditCommittedWithReturnReachesTheWorkbook()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Grid As DataGridView = Nothing, Sales As Object = Nothing
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Grid = Choose("Sales Forecast Grid").Controls.Find("DataGridView1", True).OfType(Of DataGridView).First()
                       Grid.CurrentCell = Grid.Rows(0).Cells(1)
                       Grid.BeginEdit(True)
                       Grid.EditingControl.Text = "52000"
                       ' Calls the non-public ProcessDialogKey on the edit box with Return, as the
                       ' key press does, so the grid itself commits the edit.
                       GetType(Control).GetMethod("ProcessDialogKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Grid.EditingControl, {Keys.Return})
                       ' Returns at once, and the workbook is read in the next step, after the
                       ' commit has taken effect.
                       Return True
                   End Function,
                   Function()
                       ' The grid's row 0 lands in db_sales row 1, as in the test above.
                       Sales = StartupTests.Workbook(Desktop()).GetRangeItem("db_sales").Rows(1).Cells(1).Value
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo)

        Assert.Equal(52000.0, CDbl(Sales))
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' The task pane's Industry Profile step: the industry picked shows its figures
    ' beside the plan's ratios from the workbook, and Import writes them into the plan's workbook.
    <Fact>
    Public Sub IndustryProfileStepComparesAndImportsTheIndustry()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Page As Control = Nothing, Shown As Decimal() = Nothing, Imported As Object = Nothing
        ' Reads Page when it is called, so it can only be used after Choose has set Page below.
        Dim Line = Function(Name As String) CType(Page.Controls.Find(Name, True)(0), IntegraImport_Line)
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Page = Choose("Industry Profile")
                       Page.Controls.Find("SearchTextBox", True)(0).Text = "bakeries"
                       ' The search runs directly here, so its list is filled before the next line
                       ' selects from it.
                       CType(Page.Controls.Find("SearchButton", True)(0), Button).PerformClick()
                       CType(Page.Controls.Find("SearchListBox", True)(0), ListBox).SelectedIndex = 0
                       ' Import is queued on the desktop's message loop because it shows a message
                       ' box, which the next step closes.
                       Desktop().BeginInvoke(New MethodInvoker(AddressOf CType(Page.Controls.Find("ImportButton", True)(0), Button).PerformClick))
                       Return True
                   End Function,
                   Function()
                       Dim Box As Form = ActivatorTests.MessageBox()
                       If Box Is Nothing Then Return False
                       Box.Close()
                       Return True
                   End Function,
                   Function()
                       ' Waits until the message box has gone before reading the page.
                       If ActivatorTests.MessageBox() IsNot Nothing Then Return False
                       ' Planned comes from the plan's workbook (30), and Industry from the
                       ' industry picked (52.4).
                       Shown = {Line("SalesGrowth").Planned, Line("GrossMargin").Industry}
                       ' The gross margin figure lands in db_industry row 17, the same row as in
                       ' the standalone import test.
                       Imported = StartupTests.Workbook(Desktop()).GetRangeItem("db_industry").Rows(17).Cells(0).Value
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo)

        Assert.Equal({30D, 52.4D}, Shown)
        Assert.Equal(52.4, CDbl(Imported))
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
