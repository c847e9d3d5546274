Imports System.Configuration
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Drives the whole program through its real entry point and checks what its windows end up
''' showing. Each test clears the activation registry key, sets the user settings by reflection on
''' the program's settings object, and hands RunProgram or ActivatorTests.Script a list of steps. A
''' step returns False while the window it needs is not up, and True once it has acted. Results go
''' into local variables and are asserted only after Main has returned. Clicks are posted with
''' BeginInvoke so a step returns before the click's effects, such as a message box, run. A run ends
''' through Application.ExitThread, or by closing the desktop and answering No.
''' </summary>
<Collection("Wizard windows")>
Public Class StartupTests

    Friend Shared Function OpenForm(Of T As Form)() As T
        ' Only visible forms created on the calling thread count, so hidden forms and forms owned
        ' by another thread are ignored. It returns Nothing when none is open, which the steps
        ' treat as not ready yet.
        Return Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible AndAlso Not f.InvokeRequired)
    End Function

    Friend Shared Function AllControls(Of T As Control)(ByVal Parent As Control) As IEnumerable(Of T)
        ' Depth-first: a control of type T is returned without searching inside it, and any other
        ' control is searched recursively. So a TreeView nested in a DocumentOutline is found, but
        ' a T inside a T is not.
        Return Parent.Controls.Cast(Of Control).SelectMany(Function(c) If(TypeOf c Is T, {DirectCast(c, T)}, AllControls(Of T)(c)))
    End Function

    Private Shared Function Texts(ByVal Nodes As TreeNodeCollection) As IEnumerable(Of String)
        ' Pre-order flattening puts each node's text before its children's, so the new plan's
        ' outline reads Introduction and then 1.0 Executive Summary. That makes Tree.Nodes(1)
        ' Introduction and Nodes(1).Nodes(0) Executive Summary.
        Return Nodes.Cast(Of TreeNode).SelectMany(Function(n) {n.Text}.Concat(Texts(n.Nodes)))
    End Function

    ' The program's start, as its users run it, with the product's resources as it
    ' embeds them: the trial's activation gate passed with Later, the start screen's template
    ' chosen, and the desktop shown with the new plan's outline.
    <Fact>
    Public Sub ProgramStartsOnItsTrialAndOpensANewPlanOnTheDesktop()
        ' A fresh profile: no free run used and no user settings saved yet.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim LocalData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        ' Deletes every saved user.config below local application data whose path contains the
        ' test assembly's name. When that folder is missing, the loop runs over an empty array.
        For Each Saved As String In If(Directory.Exists(LocalData), Directory.GetFiles(LocalData, "user.config", SearchOption.AllDirectories), New String() {})
            If Saved.Contains(GetType(StartupTests).Assembly.GetName().Name) Then File.Delete(Saved)
        Next
        Dim Program As Assembly = Assembly.Load("Renvetro")
        ' A user who has answered the first-run questions, with no update check or usage logs.
        Dim Settings = CType(GetType(Renvetro.Core.Windows.Application).Assembly.GetType("Renvetro.Core.Windows.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        Settings("PromptForUpdate") = False
        Settings("RanOnce") = True
        Settings("UpdateEnabled") = False
        Settings("CdiEnabled") = False
        Settings("OpenFile") = ""

        ' Filled in by the steps while the program runs, and checked only after Main has returned.
        Dim Outline As String() = Nothing, LaterText As String = Nothing, Page As Object = Nothing
        ' A lambda, so the lookup is repeated on each call; the activation window only exists once
        ' Main has started.
        Dim Activation = Function() OpenForm(Of Renvetro.Activation.ActivationWindow)()
        Using ActivatorTests.Script(
                  Function()
                      ' Waits until the activation window shows its Intro page. Choosing the Later
                      ' key before Next leads to the Later page checked by the next step.
                      If Activation() Is Nothing OrElse ActivatorTests.Find(Of Renvetro.Activation.Intro)(Activation()) Is Nothing Then Return False
                      ActivatorTests.Find(Of Renvetro.Activation.Intro)(Activation()).SelectedKey = "Later"
                      Return ActivatorTests.Click(Activation(), "Next >")
                  End Function,
                  Function()
                      If ActivatorTests.Find(Of Renvetro.Activation.Later)(Activation()) Is Nothing Then Return False
                      ' The Later page's header is read before Finish closes the window. After a
                      ' fresh registry key it should report 10 more runs.
                      LaterText = ActivatorTests.Find(Of Renvetro.Activation.Later)(Activation()).Controls("LabelHeader").Text
                      Return ActivatorTests.Click(Activation(), "Finish")
                  End Function,
                  Function()
                      Dim Start = OpenForm(Of Renvetro.Core.Windows.StartDocument)()
                      If Start Is Nothing Then Return False
                      Dim Link = AllControls(Of Renvetro.Core.Windows.StartDocument.TemplateLink)(Start).First()
                      ' OnLinkClicked is protected, so it is called by reflection with the
                      ' template's first link to raise LinkClicked as a user's click would. It is
                      ' posted with BeginInvoke so this step returns before the new plan's desktop
                      ' opens.
                      Start.BeginInvoke(New MethodInvoker(Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})))
                      Return True
                  End Function,
                  Function()
                      Dim Desktop = OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
                      If Desktop Is Nothing Then Return False
                      ' The outline's TreeView is the first one inside the desktop's
                      ' DocumentOutline; Texts flattens it into the seven titles asserted below.
                      Dim Tree As TreeView = AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop).First().Controls.OfType(Of TreeView).First()
                      Outline = Texts(Tree.Nodes).ToArray()
                      ' A section chosen in the outline opens on its page from the product's views.
                      Tree.SelectedNode = Tree.Nodes(1)
                      ' Read right after the selection and before ExitThread closes the desktop,
                      ' so it is the Introduction section's page.
                      Page = Desktop.CurrentView
                      ' Ends the message loop that Main is running, so Invoke returns at the end
                      ' of the Using block and the asserts run.
                      Application.ExitThread()
                      Return True
                  End Function)
            ' The outer array is Invoke's argument list and the inner empty array is Main's args,
            ' so the program starts with no command-line file.
            Program.GetType("Startup").GetMethod("Main").Invoke(Nothing, {New String() {}})
        End Using

        Assert.Contains("will run 10 more times", LaterText)
        Assert.Equal({"Table of Contents", "Introduction", "1.0 Executive Summary", "Plan Body", "Sales Forecast", "Sales by Year", "Appendix"}, Outline)
        Dim Section = Assert.IsType(Of Renvetro.Core.Editor.EditorPage)(Page)
        Assert.IsType(Of Renvetro.Data.Sections.Windows.Forms.SectionEditor)(Section.Editor)
        Assert.Equal("Introduction", CType(Section.DataItem, Renvetro.Data.PlanItem).Title)
        ' Removed again so the next test's program also starts with a fresh trial count.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' Starts the program on a fresh profile as its users run it (Args as on its command line),
    ' passes the trial's gate with Later and then plays Steps.
    Friend Shared Sub RunProgram(ByVal Args As String(), ByVal ParamArray Steps As Func(Of Boolean)())
        ' The same first-run settings as the first test, so no update prompt or first-run
        ' questions come between the activation window and Steps.
        Dim Settings = CType(GetType(Renvetro.Core.Windows.Application).Assembly.GetType("Renvetro.Core.Windows.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        For Each Name As String In {"PromptForUpdate", "UpdateEnabled", "CdiEnabled"}
            Settings(Name) = False
        Next
        Settings("RanOnce") = True
        Settings("OpenFile") = ""
        Dim Activation = Function() OpenForm(Of Renvetro.Activation.ActivationWindow)()
        ' The two activation steps: Later on the Intro page, then Finish once the Later page is
        ' up. AndAlso keeps Finish from being clicked while that page is missing.
        Dim Later As Func(Of Boolean)() = {
            Function()
                If Activation() Is Nothing OrElse ActivatorTests.Find(Of Renvetro.Activation.Intro)(Activation()) Is Nothing Then Return False
                ActivatorTests.Find(Of Renvetro.Activation.Intro)(Activation()).SelectedKey = "Later"
                Return ActivatorTests.Click(Activation(), "Next >")
            End Function,
            Function() ActivatorTests.Find(Of Renvetro.Activation.Later)(Activation()) IsNot Nothing AndAlso ActivatorTests.Click(Activation(), "Finish")}
        ' Later's steps are placed before the caller's, so the trial gate is always passed first.
        Using ActivatorTests.Script(Later.Concat(Steps).ToArray())
            Assembly.Load("Renvetro").GetType("Startup").GetMethod("Main").Invoke(Nothing, {Args})
        End Using
    End Sub

    ''' <summary>
    ''' Waits for the start screen and posts a click on its first template link, as in the first
    ''' test. It returns True at once, so the next step must itself wait for the desktop.
    ''' </summary>
    Friend Shared Function StartsAPlan() As Boolean
        Dim Start = OpenForm(Of Renvetro.Core.Windows.StartDocument)()
        If Start Is Nothing Then Return False
        Dim Link = AllControls(Of Renvetro.Core.Windows.StartDocument.TemplateLink)(Start).First()
        Start.BeginInvoke(New MethodInvoker(Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})))
        Return True
    End Function

    ''' <summary>
    ''' The workbook behind the desktop's current document; the cast throws if that document is not
    ''' an IPlanDocument.
    ''' </summary>
    Friend Shared Function Workbook(ByVal Desktop As Renvetro.Core.Windows.Desktop.Desktop) As Renvetro.Tables.IWorkbook
        Return CType(Desktop.DocumentContext.CurrentDocument, Renvetro.Document.Fenbetix.IPlanDocument).SpreadsheetModel.CurrentWorkbook
    End Function

    ' The title of the plan's first section, chosen in the outline, given Value when one is given.
    Private Shared Function Introduction(ByVal Desktop As Renvetro.Core.Windows.Desktop.Desktop, Optional ByVal Value As String = Nothing) As String
        ' Nodes(1) is Introduction in the new plan's outline, so the page opened by selecting it
        ' has that section as its DataItem.
        Dim Tree As TreeView = AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop).First().Controls.OfType(Of TreeView).First()
        Tree.SelectedNode = Tree.Nodes(1)
        Dim Item = CType(CType(Desktop.CurrentView, Renvetro.Core.Editor.EditorPage).DataItem, Renvetro.Data.PlanItem)
        ' Both statements belong to the single-line If, so the title is changed and saved only
        ' when Value is given. With Value Nothing the title is only read.
        If Value IsNot Nothing Then Item.Title = Value : Item.Save()
        Return Item.Title
    End Function

    ' The desktop closed as its user closes it, once no other message loop runs (a message posted
    ' lets one whose window has gone end); a question about unsaved changes answered No.
    Friend Shared Function Closes() As Boolean
        Dim Desktop = OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        If ActivatorTests.Loops() > 1 Then Desktop.BeginInvoke(New MethodInvoker(AddressOf Desktop.Refresh)) : Return False
        Desktop.BeginInvoke(New MethodInvoker(AddressOf Desktop.Close))
        Return True
    End Function

    Friend Shared Function AnswersNo() As Boolean
        ' A step for any message box: it waits for one, then posts a click on its No button. First
        ' throws if the box has no No button.
        Dim Box As Form = ActivatorTests.MessageBox()
        If Box Is Nothing Then Return False
        Dim No As Button = AllControls(Of Button)(Box).First(Function(b) b.Text = "No")
        Box.BeginInvoke(New MethodInvoker(AddressOf No.PerformClick))
        Return True
    End Function

    ' A new plan with a section renamed, saved as one package with its workbook and
    ' closed; then opened again from the command line with the new title, and saved in place.
    <Fact>
    Public Sub PlanIsSavedClosedAndOpenedFromTheCommandLineWithItsWorkbook()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' A new .bpdx path in the temp folder, so each run saves to a file that no earlier run
        ' left behind.
        Dim Plan As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".bpdx")
        ' Saved and Resaved are nullable, so Nothing means that save has not run yet; the closing
        ' step of the second run waits on Resaved for that reason.
        Dim Saved, Resaved As Boolean?, Reopened As Object = Nothing, Adopted As String = Nothing, Box As String = Nothing
        Dim Desktop = Function() OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        ' First run: a new plan has its Introduction renamed and is saved with SaveAs, then the
        ' desktop is closed and its question answered No.
        RunProgram({}, AddressOf StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Introduction(Desktop(), "Saved Introduction")
                       Saved = Desktop().DocumentContext.SaveAs(Plan)
                       Return True
                   End Function, AddressOf Closes, AddressOf AnswersNo)
        ' Second run, with the plan's path as the only command-line argument, so the desktop
        ' should open that file.
        RunProgram({Plan},
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Reopened = Introduction(Desktop())
                       Adopted = Desktop().DocumentContext.Filename
                       ' Parsed as Resaved = (Adopted = Plan AndAlso Save()): Save runs only when
                       ' the reopened document kept the plan's path. Posting it to the desktop
                       ' lets this step return first.
                       Desktop().BeginInvoke(New MethodInvoker(Sub() Resaved = Adopted = Plan AndAlso Desktop().DocumentContext.Save()))
                       Return True
                   End Function,
                   Function()
                       ' Any message box raised by that save has its text kept and is closed. Box
                       ' must stay Nothing, so saving in place shows no box.
                       If ActivatorTests.MessageBox() IsNot Nothing Then Box = ActivatorTests.MessageBox().Text : ActivatorTests.MessageBox().Close()
                       ' Waits for the posted save to have set Resaved before closing the desktop.
                       Return Resaved IsNot Nothing AndAlso Closes()
                   End Function, AddressOf AnswersNo)

        Assert.True(Saved)
        Dim Package = Renvetro.Packaging.Package.Open(Plan, FileAccess.Read)
        ' Sorted so the check does not depend on the package's stored part order: the plan XML and
        ' its workbook.
        Dim Parts As String() = Package.Partnames.OrderBy(Function(n) n).ToArray()
        Package.Close()
        Assert.Equal({"Fenbetix.xml", "Workbook.xls"}, Parts)
        Assert.Equal("Saved Introduction", Reopened)
        Assert.Equal(Plan, Adopted)
        Assert.Null(Box)
        Assert.True(Resaved)
        File.Delete(Plan)
    End Sub

    ' On a new plan: the seed table's page shows its definition from the seed workbook,
    ' whose total is computed, and the seed chart's page draws it from that table's range.
    <Fact>
    Public Sub NewPlanShowsTheSeedTableAndChartPages()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Table As Renvetro.Editor.IEditorView = Nothing, Chart As Renvetro.Editor.IEditorView = Nothing, Total As Object = Nothing
        Dim Desktop = Function() OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        RunProgram({}, AddressOf StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Dim Tree As TreeView = AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop()).First().Controls.OfType(Of TreeView).First()
                       ' Nodes(2) is Plan Body. Its first child, Sales Forecast, is the table
                       ' page; its second, Sales by Year, is the chart page.
                       Tree.SelectedNode = Tree.Nodes(2).Nodes(0)
                       Table = CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage).Editor
                       ' The db_sales range's Rows(3).Cells(1) is read straight from the workbook;
                       ' the asserts below expect the computed 70,000.
                       Total = Workbook(Desktop()).GetRangeItem("db_sales").Rows(3).Cells(1).Value
                       Tree.SelectedNode = Tree.Nodes(2).Nodes(1)
                       Chart = CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage).Editor
                       Application.ExitThread()
                       Return True
                   End Function)

        Assert.Equal("SalesForecast", CType(Table, Renvetro.Tables.ISpreadsheetView).LastTableDefinition.ID)
        Assert.Equal(70000.0, CDbl(Total))
        Assert.Equal("Sales by Year", Assert.IsType(Of Renvetro.Charts.CFX.Windows.Forms.ChartEditor)(Chart).Title)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub


    Friend Shared Function MenuItem(ByVal Desktop As Form, ByVal Text As String) As ToolStripMenuItem
        ' Looks only at the drop-down items of each tool strip's top-level menu items. Texts are
        ' compared with ampersands removed so that "Backup" matches its mnemonic form. First
        ' throws when no item matches.
        Return AllControls(Of ToolStrip)(Desktop).SelectMany(Function(m) m.Items.OfType(Of ToolStripMenuItem)).SelectMany(Function(i) i.DropDownItems.OfType(Of ToolStripMenuItem)).First(Function(i) i.Text.Replace("&", "") = Text)
    End Function

    ' A saved plan backed up from the File menu and restored from the Restore window, which
    ' comes up with a backup chosen and ready to restore, in place of the open plan. Backed up at
    ' D2 90,000 and changed to 11,111, the restored plan shows 90,000; File > Exit asks to save it,
    ' as any unsaved plan, and the program ends on No.
    <Fact>
    Public Sub PlanIsBackedUpFromTheMenuAndRestored()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Plan As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".bpdx")
        ' Where the backup is expected: a file named after the plan under the roaming
        ' Renvetro\Backups folder. It is deleted at the end.
        Dim Backup As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Renvetro", "Backups", Path.GetFileName(Plan))
        Dim Box As String = Nothing, Offered As String = Nothing, Ready As Boolean, Changed As Object = Nothing, Restored As Object = Nothing
        Dim RestoredD2 As Object = Nothing, Asked As Object = Nothing
        Dim Desktop = Function() OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        Dim Window = Function() OpenForm(Of Renvetro.Core.Windows.RestoreWindow)()
        ' Reads the db_sales cell that the comments call D2. Given a Value, it first writes that
        ' cell and saves the range back to the workbook; D2(Nothing) only reads.
        Dim D2 = Function(Value As Object)
                     Dim Sales = Workbook(Desktop()).GetRangeItem("db_sales")
                     If Value IsNot Nothing Then Sales.Rows(1).Cells(3).Value = Value : Workbook(Desktop()).SaveRangeItem(Sales)
                     Return Sales.Rows(1).Cells(3).Value
                 End Function
        ' Posts a click on a menu item found by its text, so the step returns before that item's
        ' dialog or message box opens.
        Dim Choose = Sub(Text As String) Desktop().BeginInvoke(New MethodInvoker(AddressOf MenuItem(Desktop(), Text).PerformClick))
        RunProgram({}, AddressOf StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Desktop().DocumentContext.SaveAs(Plan)
                       ' Saved first so the plan has a file; 90,000 is then written and Backup
                       ' chosen with that value in place.
                       D2(90000.0) : Choose("Backup")
                       Return True
                   End Function,
                   Function()
                       ' Backup's confirmation: its text is kept and the box closed. D2 is then
                       ' changed to 11,111 so the restored plan can be told apart from the open
                       ' one.
                       If ActivatorTests.MessageBox() Is Nothing Then Return False
                       Box = ActivatorTests.MessageBox().Text
                       ActivatorTests.MessageBox().Close()
                       ' The document before the restore, compared by reference with the one after
                       ' it to show that the restore replaced it.
                       Changed = Desktop().DocumentContext.CurrentDocument
                       D2(11111.0) : Choose("Restore...")
                       Return True
                   End Function,
                   Function()
                       If Window() Is Nothing Then Return False
                       Dim List As ListView = Window().Controls.Find("ListView1", True)(0)
                       Dim Restore As Button = Window().Controls.Find("ButtonRestore", True)(0)
                       Ready = Restore.Enabled
                       ' Ready is read before anything is selected, so it records whether Restore
                       ' was enabled when the window came up. The backup named like the plan file
                       ' is then selected alone.
                       Dim Item As ListViewItem = List.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) i.Text = Path.GetFileName(Plan))
                       List.SelectedItems.Clear()
                       If Item IsNot Nothing Then Offered = Item.Text : Item.Selected = True
                       ' If Restore was not ready, the window is closed instead, so the run still
                       ' moves on and the asserts report the failure.
                       Window().BeginInvoke(New MethodInvoker(Sub() If Ready Then Restore.PerformClick() Else Window().Close()))
                       Return True
                   End Function,
                   Function()
                       ' Waits until the Restore window is gone and only one message loop runs,
                       ' posting a Refresh each time as Closes does.
                       If Window() IsNot Nothing OrElse ActivatorTests.Loops() > 1 Then Desktop().BeginInvoke(New MethodInvoker(AddressOf Desktop().Refresh)) : Return False
                       Restored = Desktop().DocumentContext.CurrentDocument
                       ' After the restore D2 should be the backed-up 90,000, not 11,111; choosing
                       ' Exit then brings up the question about saving.
                       RestoredD2 = D2(Nothing) : Choose("Exit")
                       Return True
                   End Function,
                   Function()
                       If ActivatorTests.MessageBox() Is Nothing Then Return False
                       ' Read while Exit's question is up and before No is clicked, so it shows
                       ' the value of the plan being asked about.
                       Asked = D2(Nothing)
                       Return AnswersNo()
                   End Function)

        Assert.Equal("Backup", Box)
        Assert.Equal(Path.GetFileName(Plan), Offered)
        Assert.True(Ready)
        Assert.NotSame(Changed, Restored)
        Assert.Equal(90000.0, CDbl(RestoredD2))
        Assert.Equal(90000.0, CDbl(Asked))
        ' No desktop is left after No, so the program has ended.
        Assert.Null(Desktop())
        File.Delete(Plan)
        File.Delete(Backup)
    End Sub

    ' A program closed by its user stops its auto backup, so no timer keeps the closed desktop
    ' and its plan backing up after the program has ended.
    <Fact>
    Public Sub ClosedProgramStopsItsAutoBackup()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' BackupTimer is a non-public instance property of the application object. App is taken
        ' from the desktop's private Application field during the run and checked again after the
        ' program has ended.
        Dim App As Object = Nothing, Backup = GetType(Renvetro.Core.Windows.Application).GetProperty("BackupTimer", BindingFlags.NonPublic Or BindingFlags.Instance)
        RunProgram({}, AddressOf StartsAPlan,
                   Function()
                       Dim Desktop = OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
                       If Desktop Is Nothing Then Return False
                       App = GetType(Renvetro.Core.Windows.Desktop.Desktop).GetField("Application", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Desktop)
                       Assert.True(CType(Backup.GetValue(App), Timer).Enabled)
                       Return Closes()
                   End Function, Function() OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)() Is Nothing OrElse AnswersNo())
        ' Read from the same application object after Main has returned: closing must have stopped
        ' its timer.
        Assert.False(CType(Backup.GetValue(App), Timer).Enabled)
    End Sub

End Class
