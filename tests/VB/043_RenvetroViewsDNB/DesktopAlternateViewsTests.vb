Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

<Collection("Wizard windows")>
Public Class DesktopAlternateViewsTests

    ' From the program's start: a section's page has no view tabs; the seed chart's page
    ' shows the views of its group as tabs below it, and a click on the other tab shows that view.
    <Fact>
    Public Sub ChartPageTabsSwitchToTheOtherView()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim OnSection As Boolean = True, Tabs As String() = Nothing, Selected As String = Nothing
        Dim Before, After As Renvetro.Charts.ChartTypeEnum
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Dim Tree As TreeView = StartupTests.AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop()).First().Controls.OfType(Of TreeView).First()
                       Dim Strip = StartupTests.AllControls(Of Renvetro.Views.DNB.AlternateViewsTabStrip)(Desktop()).Single()
                       Tree.SelectedNode = Tree.Nodes(1)
                       OnSection = CType(Strip, Control).Visible
                       Tree.SelectedNode = Tree.Nodes(2).Nodes(1)
                       Dim Chart = CType(CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage).Editor, Renvetro.Charts.IChartView)
                       Tabs = Strip.Tabs.Select(Function(t) t.Text).ToArray()
                       Before = Chart.ChartType
                       ' A click as the strip takes it: the tab pressed is selected, then the click.
                       Strip.SelectedTab = Strip.Tabs(1)
                       GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Strip, {EventArgs.Empty})
                       After = Chart.ChartType
                       Selected = Strip.SelectedTab.Text
                       Application.ExitThread()
                       Return True
                   End Function)

        Assert.False(OnSection)
        Assert.Equal({"Bars", "Lines"}, Tabs)
        Assert.Equal(Renvetro.Charts.ChartTypeEnum.clusterbar, Before)
        Assert.Equal(Renvetro.Charts.ChartTypeEnum.line, After)
        Assert.Equal("Lines", Selected)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
