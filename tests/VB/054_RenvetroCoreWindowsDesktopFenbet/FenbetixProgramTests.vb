Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Renvetro.Core.Windows.Desktop.Fenbetix
Imports Xunit

<Collection("Wizard windows")>
Public Class FenbetixProgramTests

    Private Shared Function Desktop() As Renvetro.Core.Windows.Desktop.Desktop
        Return StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
    End Function

    ' The Desktop's menu entry with this text, found in any menu or submenu.
    Friend Shared Function MenuItem(ByVal Text As String) As ToolStripMenuItem
        ' Walks only two levels: the menus' top-level items, then the direct drop-down items of
        ' each; an item nested deeper than that is never compared.
        Dim Items = StartupTests.AllControls(Of MenuStrip)(Desktop()).SelectMany(Function(m) m.Items.OfType(Of ToolStripMenuItem))
        Items = Items.Concat(Items.SelectMany(Function(i) i.DropDownItems.OfType(Of ToolStripMenuItem)))
        ' Ampersands are stripped so that an entry shown with an access key, such as
        ' "&Dashboard...", still matches the plain text; First throws if no entry matches.
        Return Items.First(Function(i) i.Text.Replace("&", "") = Text)
    End Function

    ' From the program's start: Tools > Dashboard opens the dashboard on its main page, with
    ' the new plan's chart drawn from the plan's workbook.
    <Fact>
    Public Sub DashboardOpensFromItsMenuWithThePlansChart()
        ' Passing False makes the delete a no-op when the key is absent, so the program starts
        ' without activation values left by an earlier run, whether or not one existed.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Title As String = Nothing, Chart As String = Nothing
        ' The program is started with no arguments; each step below returns False while the form
        ' it needs is not yet open, and True once it has done its work.
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       ' The click is posted to the Desktop's own thread rather than performed
                       ' here, so this step returns at once and the next step looks for the
                       ' dashboard on its own.
                       Desktop().BeginInvoke(New MethodInvoker(AddressOf MenuItem("Dashboard...").PerformClick))
                       Return True
                   End Function,
                   Function()
                       Dim Window = StartupTests.OpenForm(Of DashboardWindow)()
                       If Window Is Nothing Then Return False
                       ' Find searches all nested children; indexing (0) throws if no control has
                       ' that name, failing the step instead of returning an empty title.
                       Title = Window.Controls.Find("LabelTitle", True)(0).Text
                       Chart = Window.Controls.Find("Chart1", True).OfType(Of Renvetro.Charts.CFX.Windows.Forms.ChartEditor)().First().Title
                       Window.Close()
                       Return True
                   End Function, AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        ' Title and Chart were filled inside the closures, so they are only read here, after the
        ' program has run to its end.
        Assert.Equal("Main Charts", Title)
        Assert.Equal("Sales by Year", Chart)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' From the program's start: Tools > Dashboard opens the dashboard again after
    ' it was closed (a second and a third time), each time with the plan's chart drawn.
    <Fact>
    Public Sub DashboardOpensAgainAfterItWasClosed()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Charts As New List(Of String)
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       ' All three rounds run inside one step, so each click must leave a newly
                       ' opened dashboard that OpenForm can find straight away; the previous one
                       ' was closed at the end of the round before.
                       For Each Time As Integer In {1, 2, 3}
                           MenuItem("Dashboard...").PerformClick()
                           ' No Nothing check here: if the click did not open the window
                           ' synchronously, the next line throws and the test fails.
                           Dim Window = StartupTests.OpenForm(Of DashboardWindow)()
                           Charts.Add(Window.Controls.Find("Chart1", True).OfType(Of Renvetro.Charts.CFX.Windows.Forms.ChartEditor)().First().Title)
                           Window.Close()
                       Next
                       Return True
                   End Function, AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        ' Three equal titles show that reopening after Close draws the same chart each time rather
        ' than an empty one.
        Assert.Equal({"Sales by Year", "Sales by Year", "Sales by Year"}, Charts)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' From the program's start: the main page's "More" link opens Sales plan vs actual, whose
    ' monthly Actuals chart is drawn from the seed plan's Actual table, and whose "Edit Table"
    ' link shows the plan's Sales Forecast table.
    <Fact>
    Public Sub DashboardPlanVsActualShowsTheActualChart()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Title As String = Nothing, Rows As String = Nothing, Shown As String = Nothing
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Desktop().BeginInvoke(New MethodInvoker(AddressOf MenuItem("Dashboard...").PerformClick))
                       Return True
                   End Function,
                   Function()
                       Dim Window = StartupTests.OpenForm(Of DashboardWindow)()
                       If Window Is Nothing Then Return False
                       Dim More As Control = Window.Controls.Find("LinkLabel1", True)(0)
                       ' OnLinkClicked is a protected method of LinkLabel, so it is called through
                       ' reflection to raise LinkClicked as a user's click would; the event
                       ' arguments carry no particular link.
                       More.GetType().GetMethod("OnLinkClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(More, {New LinkLabelLinkClickedEventArgs(Nothing)})
                       ' Single requires exactly one plan-vs-actual page in the window once the
                       ' link has been followed.
                       Dim Page As Dashboard_PAV = StartupTests.AllControls(Of Dashboard_PAV)(Window).Single()
                       ' Picks the combo's second entry; together with the Actual radio button
                       ' this selects the chart whose title and rows are read below.
                       CType(Page.Controls.Find("ComboBox1", True)(0), ComboBox).SelectedIndex = 1
                       CType(Page.Controls.Find("RadioButtonActual", True)(0), RadioButton).Checked = True
                       Dim Chart = CType(Page.Controls.Find("ChartDisplay", True)(0), Renvetro.Charts.CFX.Windows.Forms.ChartEditor)
                       Title = Chart.Title
                       ' Takes the first cell of every data row, so two rows labelled Sales and
                       ' Other Sales give "Sales,Other Sales".
                       Rows = String.Join(",", Chart.RangeDataSource.Rows.Cast(Of Renvetro.Tables.Row).Select(Function(r) CStr(r.Cells(0).Value)))
                       Dim EditTable As Control = Page.Controls.Find("LinkLabel1", True)(0)
                       EditTable.GetType().GetMethod("OnLinkClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(EditTable, {New LinkLabelLinkClickedEventArgs(Nothing)})
                       ' Following Edit Table changes the Desktop's current view; it is cast to an
                       ' editor page and its data item to a plan item to read which table is
                       ' shown.
                       Shown = CType(CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage).DataItem, Renvetro.Data.PlanItem).Title
                       Window.Close()
                       Return True
                   End Function, AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        Assert.Equal("Sales Actual by Month", Title)
        Assert.Equal("Sales,Other Sales", Rows)
        Assert.Equal("Sales Forecast", Shown)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' From the program's start: Import on Sales plan vs actual runs the product's
    ' QuickBooks import ("Actual" choice) into the plan, and the page's monthly Actuals chart is
    ' drawn again with the imported sales.
    <Fact>
    Public Sub DashboardImportBringsQuickBooksActualsIntoItsChart()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' A temporary company file holds one income account and one transaction of 900.00 dated
        ' the first day of the current month, so the imported value lands in the current month's
        ' column.
        Dim Company As String = Path.GetTempFileName()
        File.WriteAllText(Company, "<QBCompany><Account name=""Sales"" type=""Income""/><Transaction account=""Sales"" date=""" & Now.ToString("yyyy-MM-01") & """ amount=""900.00""/></QBCompany>")
        ' The path is placed in the process environment before the program starts, under the
        ' variable name the import reads.
        Environment.SetEnvironmentVariable("QUICKBOOKS_COMPANY_FILE", Company)
        ' A lambda, not a variable, so each call looks up the wizard afresh: it is Nothing before
        ' the import opens it and again once it has closed.
        Dim Wizard = Function() StartupTests.OpenForm(Of Renvetro.Wizard.WizardForm)()
        Dim Page As Dashboard_PAV = Nothing, Sales As String = Nothing
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Desktop().BeginInvoke(New MethodInvoker(AddressOf MenuItem("Dashboard...").PerformClick))
                       Return True
                   End Function,
                   Function()
                       Dim Window = StartupTests.OpenForm(Of DashboardWindow)()
                       If Window Is Nothing Then Return False
                       Dim More As Control = Window.Controls.Find("LinkLabel1", True)(0)
                       More.GetType().GetMethod("OnLinkClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(More, {New LinkLabelLinkClickedEventArgs(Nothing)})
                       Page = StartupTests.AllControls(Of Dashboard_PAV)(Window).Single()
                       CType(Page.Controls.Find("ComboBox1", True)(0), ComboBox).SelectedIndex = 1
                       CType(Page.Controls.Find("RadioButtonActual", True)(0), RadioButton).Checked = True
                       ' The Import click is posted to the page's thread so this step returns
                       ' rather than waiting on the wizard the click opens.
                       Page.BeginInvoke(New MethodInvoker(AddressOf CType(Page.Controls.Find("ButtonImport", True)(0), Button).PerformClick))
                       Return True
                   End Function,
                   Function() Wizard() IsNot Nothing,
                   Function()
                       ' Returns True only once the wizard has gone; every other call clicks one
                       ' button and returns False, so the wizard is advanced one page per call.
                       If Wizard() Is Nothing Then Return True
                       Dim Chooser As Renvetro.Views.Common.RadioChooser = ActivatorTests.Find(Of Renvetro.Views.Common.RadioChooser)(Wizard())
                       ' Not every wizard page carries a radio chooser; on a page that does, the
                       ' "Actuals" key is selected before moving on.
                       If Chooser IsNot Nothing Then Chooser.SelectedKey = "Actuals"
                       ' Clicks Finish when the navigator's first child holds a button with that
                       ' text, otherwise "Next >".
                       ActivatorTests.Click(Wizard(), If(Wizard().Controls.Find("WizardNavigator", True)(0).Controls(0).Controls.OfType(Of Button).Any(Function(b) b.Text = "Finish"), "Finish", "Next >"))
                       Return False
                   End Function,
                   Function()
                       Dim Chart = CType(Page.Controls.Find("ChartDisplay", True)(0), Renvetro.Charts.CFX.Windows.Forms.ChartEditor)
                       ' Page was kept from the earlier step; the first row's first four cells are
                       ' joined with "|", giving "Sales||900|0" here: the label, an empty cell,
                       ' the imported 900 and 0.
                       Sales = String.Join("|", Chart.RangeDataSource.Rows(0).Cells.Cast(Of Renvetro.Tables.Cell).Take(4).Select(Function(c) CStr(c.Value)))
                       ' The dashboard is looked up again and closed, so the steps that follow
                       ' shut the program down.
                       StartupTests.OpenForm(Of DashboardWindow)().Close()
                       Return True
                   End Function, AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        Assert.Equal("Sales||900|0", Sales)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' From the program's start: File > Save As Template asks the template's title and writes
    ' the template among the user's templates.
    <Fact>
    Public Sub SaveAsTemplateFromItsMenuWritesTheTemplate()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' A GUID in "N" format (32 hex digits, no dashes) makes the name unique, so the Single
        ' lookup afterwards finds only this run's template.
        Dim Name As String = "Template " & Guid.NewGuid().ToString("N"), Box As String = Nothing
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Desktop().BeginInvoke(New MethodInvoker(AddressOf MenuItem("Save As Template...").PerformClick))
                       Return True
                   End Function,
                   Function()
                       Dim Window = StartupTests.OpenForm(Of FormSaveAsTemplate)()
                       If Window Is Nothing Then Return False
                       Window.Controls.Find("TextBoxTitle", True)(0).Text = Name
                       Dim Ok As Button = CType(Window.Controls.Find("ButtonOk", True)(0), Button)
                       ' OK is posted so this step returns while the save runs; the next step
                       ' waits for the message box it shows.
                       Window.BeginInvoke(New MethodInvoker(AddressOf Ok.PerformClick))
                       Return True
                   End Function,
                   Function()
                       ' Waits until a message box is open, then keeps its text before closing it
                       ' so the program can carry on.
                       If ActivatorTests.MessageBox() Is Nothing Then Return False
                       Box = ActivatorTests.MessageBox().Text
                       ActivatorTests.MessageBox().Close()
                       Return True
                   End Function, AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        Assert.Equal("Template Saved", Box)
        ' Settings are read after the program has finished, so they reflect what the save wrote.
        Dim Settings As New Renvetro.Core.Windows.UserSettings
        Dim Template = Settings.Templates.Cast(Of Renvetro.Core.Template).Single(Function(t) t.Name = Name)
        Assert.True(File.Exists(Template.Filename))
        ' Clean-up: the template file, its settings entry and then the saved settings are removed
        ' in turn, so reruns do not pile up templates.
        File.Delete(Template.Filename)
        Settings.Templates.Remove(Template)
        Settings.Save()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' From the program's start: Next walks the new plan's table task through its table
    ' wizard's pages, the introduction, the spreadsheet and the preview of the table, then the
    ' currency, forecast grid and industry profile steps.
    <Fact>
    Public Sub NextWalksTheTableWizardsPages()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Pages As New List(Of String), Previewed As String = Nothing
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       ' The Next button is found by name among every tool strip's items, since it
                       ' sits on a tool strip rather than in a menu.
                       Dim NextButton = StartupTests.AllControls(Of ToolStrip)(Desktop()).SelectMany(Function(t) t.Items.OfType(Of ToolStripItem)).First(Function(i) i.Name = "NextToolStripButton")
                       ' Clicks until Next disables itself, recording the type name of each view
                       ' the click leads to.
                       Do While NextButton.Enabled
                           NextButton.PerformClick()
                           Pages.Add(Desktop().CurrentView.GetType().Name)
                           ' Keeps the table id of the preview page while it is current.
                           If TypeOf Desktop().CurrentView Is Workspace_Preview Then Previewed = CType(Desktop().CurrentView, Workspace_Preview).TableId
                       Loop
                       Return True
                   End Function, AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        ' SkipWhile drops the views before TableIntro, so only the table task's pages, in this
        ' exact order, are compared.
        Assert.Equal({"TableIntro", "EditorPage", "Workspace_Preview", "ChangeCurrency", "Grid", "IntegraImport"}, Pages.SkipWhile(Function(p) p <> "TableIntro"))
        Assert.Equal("Tables/SalesForecast", Previewed)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
