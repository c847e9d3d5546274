Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

<Collection("Wizard windows")>
Public Class DesktopPagesTests

    Friend Shared Function Desktop() As Renvetro.Core.Windows.Desktop.Desktop
        Return StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
    End Function

    ''' <summary>
    ''' The outline tree is the first TreeView directly inside the first DocumentOutline on the
    ''' desktop.
    ''' </summary>
    Friend Shared Function Tree() As TreeView
        Return StartupTests.AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop()).First().Controls.OfType(Of TreeView).First()
    End Function

    ''' <summary>
    ''' CType throws an invalid cast exception if the current view is not an editor page, so callers
    ''' check the view's type first where it may differ.
    ''' </summary>
    Friend Shared Function Page() As Renvetro.Core.Editor.EditorPage
        Return CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage)
    End Function

    ' Posts a click on the button named Name in the open window of type T, once it is up.
    Friend Shared Function Clicks(Of T As Form)(ByVal Name As String) As Boolean
        Dim Window As T = StartupTests.OpenForm(Of T)()
        If Window Is Nothing Then Return False
        Window.BeginInvoke(New MethodInvoker(AddressOf CType(Window.Controls.Find(Name, True)(0), Button).PerformClick))
        Return True
    End Function

    ' An organizational chart inserted from the Insert menu opens on its data group's
    ' page, in the tree chart editor; a name inserted there is drawn and kept when the page is left.
    <Fact>
    Public Sub InsertedOrgChartOpensInItsEditorAndKeepsANameInserted()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Editor As Renvetro.TreeCharts.Windows.Forms.TreeChartEditor = Nothing, Title As String = Nothing, Kept As String = Nothing
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       ' Choosing the third top node gives the Insert command a data group to
                       ' insert into.
                       Tree().SelectedNode = Tree().Nodes(2)
                       ' ContainsKey matches by item Name, so this finds whichever top menu holds
                       ' the OrganizationalCharts entry.
                       Dim Item = StartupTests.AllControls(Of MenuStrip)(Desktop()).First().Items.OfType(Of ToolStripMenuItem).First(Function(i) i.DropDownItems.ContainsKey("OrganizationalCharts")).DropDownItems("OrganizationalCharts")
                       Desktop().BeginInvoke(New MethodInvoker(AddressOf Item.PerformClick))
                       Return True
                   End Function,
                   Function() Clicks(Of Renvetro.Outline.FormInsert)("ButtonOk"),
                   Function()
                       ' The step waits until the insert window has closed and the desktop shows
                       ' an editor page for the new item.
                       If StartupTests.OpenForm(Of Renvetro.Outline.FormInsert)() IsNot Nothing OrElse Not TypeOf Desktop().CurrentView Is Renvetro.Core.Editor.EditorPage Then Return False
                       Editor = TryCast(Page().Editor, Renvetro.TreeCharts.Windows.Forms.TreeChartEditor)
                       Title = CType(Page().DataItem, Renvetro.Data.PlanItem).Title
                       ' If the page's editor is not a tree chart editor, nothing is posted and
                       ' Editor stays Nothing, so the NotNull assertion fails.
                       If Editor IsNot Nothing Then Desktop().BeginInvoke(New MethodInvoker(AddressOf Editor.Commands("insertName").Execute))
                       Return True
                   End Function,
                   Function()
                       Dim Name = StartupTests.OpenForm(Of Renvetro.TreeCharts.Windows.Forms.InsertName)()
                       If Name Is Nothing Then Return False
                       ' The name is typed into the dialog's text box before OK is posted, so the
                       ' dialog returns it.
                       Name.Controls.Find("TextBox1", True)(0).Text = "Ann Lee"
                       Return Clicks(Of Renvetro.TreeCharts.Windows.Forms.InsertName)("OK_Button")
                   End Function,
                   Function()
                       ' The step waits until the name dialog has closed.
                       If StartupTests.OpenForm(Of Renvetro.TreeCharts.Windows.Forms.InsertName)() IsNot Nothing Then Return False
                       ' The outline moves to another top node and then back to the chart, the
                       ' third child under the third top node. This leaves the chart page, so the
                       ' name read afterwards is the one kept when the page was left.
                       Tree().SelectedNode = Tree().Nodes(1)
                       Tree().SelectedNode = Tree().Nodes(2).Nodes(2)
                       ' The inserted name is read from the first child of the chart model's first
                       ' node.
                       Kept = CType(Page().Editor, Renvetro.TreeCharts.Windows.Forms.TreeChartEditor).DisplayTreeChart.Model.Nodes(0).Nodes(0).Title
                       ' ExitThread ends the message loop here, because this run has no closing
                       ' steps after this one.
                       Application.ExitThread()
                       Return True
                   End Function)

        Assert.NotNull(Editor)
        Assert.Equal("New Organizational Chart", Title)
        Assert.Equal("Ann Lee", Kept)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' Once the chart page's Lines tab is clicked (which leaves the chart to be saved),
    ' the next outline choice shows its own page, the outline stays on it, and All Items still
    ' lists the saved chart.
    <Fact>
    Public Sub ChoiceAfterTheChartsTabIsClickedShowsItsOwnPage()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Shown As String = Nothing, Selected As String = Nothing, Listed As Boolean
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       ' The second child under the third top node is the chart page that has the
                       ' alternate views tab strip.
                       Tree().SelectedNode = Tree().Nodes(2).Nodes(1)
                       Dim Tabs = StartupTests.AllControls(Of Renvetro.Views.DNB.AlternateViewsTabStrip)(Desktop()).First()
                       Tabs.SelectedTabIndex = 1
                       ' OnClick is protected on Control, so reflection calls it to raise the
                       ' strip's Click as a user click would, after the tab index has been set.
                       GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Tabs, {EventArgs.Empty})
                       Tree().SelectedNode = Tree().Nodes(1)
                       ' Title and editor type are joined into one string, so a single assertion
                       ' checks both. For example, "Introduction/SectionEditor" means the
                       ' Introduction item is shown in a SectionEditor.
                       Shown = CType(Page().DataItem, Renvetro.Data.PlanItem).Title & "/" & Page().Editor.GetType().Name
                       Selected = Tree().SelectedNode.Text
                       ' The chart must still be listed under its key "Charts/SalesChart" after
                       ' the page switch.
                       Listed = StartupTests.AllControls(Of Renvetro.Outline.AllItemsAllTypes)(Desktop()).First().GetNodeById("Charts/SalesChart") IsNot Nothing
                       Application.ExitThread()
                       Return True
                   End Function)

        Assert.Equal("Introduction/SectionEditor", Shown)
        Assert.Equal("Introduction", Selected)
        Assert.True(Listed)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' Another plan opened while the Sales Forecast page is shown: the page leaves
    ' before its plan closes, and the program goes on with the plan opened.
    <Fact>
    Public Sub PlanOpenedWhileTheTablePageIsShownReplacesIt()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' Each path gets a fresh GUID so the plan files cannot clash with other files in the temp
        ' folder.
        Dim First As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".bpdx")
        Dim Second As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".bpdx")
        Dim Opened As Boolean, Replaced As Boolean
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       ' Both files are written from the new plan, so opening First later reads a
                       ' real plan file.
                       Desktop().DocumentContext.SaveAs(First)
                       Desktop().DocumentContext.SaveAs(Second)
                       ' The Sales Forecast table page is shown before the other plan is opened.
                       Tree().SelectedNode = Tree().Nodes(2).Nodes(0)
                       ' The old document is kept only to compare references afterwards.
                       Dim Old = Desktop().DocumentContext.CurrentDocument
                       Opened = Desktop().DocumentContext.OpenDocument(First, "Desktop")
                       ' IsNot compares object identity, so any new document object counts as a
                       ' replacement.
                       Replaced = Desktop().DocumentContext.CurrentDocument IsNot Old
                       Application.ExitThread()
                       Return True
                   End Function)

        Assert.True(Opened)
        Assert.True(Replaced)
        File.Delete(First)
        File.Delete(Second)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
