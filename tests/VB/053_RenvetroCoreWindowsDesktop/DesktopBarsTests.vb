Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

<Collection("Wizard windows")>
Public Class DesktopBarsTests

    ''' <summary>
    ''' Flattens recursively: each item is followed by every item of its drop-down, at any depth, so
    ''' entries nested in menus are found along with top-level buttons.
    ''' </summary>
    Private Shared Function Items(ByVal Within As IEnumerable(Of ToolStripItem)) As IEnumerable(Of ToolStripItem)
        Return Within.SelectMany(Function(i) {i}.Concat(If(TypeOf i Is ToolStripDropDownItem, Items(CType(i, ToolStripDropDownItem).DropDownItems.Cast(Of ToolStripItem)), {})))
    End Function

    Private Shared Function Item(ByVal Desktop As Form, ByVal Name As String) As ToolStripItem
        ' Searches every ToolStrip on the desktop by item Name. First throws if no item has that
        ' name.
        Return Items(StartupTests.AllControls(Of ToolStrip)(Desktop).SelectMany(Function(s) s.Items.Cast(Of ToolStripItem))).First(Function(i) i.Name = Name)
    End Function

    ' From the program's start: an item chosen in All Items shows its page; Full Screen on the
    ' navigation bar hides the task pane and the outline and brings them back; Home on the toolbar
    ' shows the home page under its title; Next Task moves on and Previous Task comes back; Tools >
    ' Options > Desktop opens the desktop options.
    <Fact>
    Public Sub AllItemsFullScreenHomeNextBackAndOptionsFromTheDesktopsBars()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Chosen As String = Nothing, Full, Restored As String, Home, Moved, Back As String, Options As Boolean
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        Dim Title = Function() Desktop().Controls.Find("LabelTitle", True)(0).Text
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       ' The All Items tree is the first TreeView inside the Everything part of
                       ' the first AllItems control.
                       Dim All As TreeView = StartupTests.AllControls(Of Renvetro.Outline.AllItems)(Desktop()).First().Everything.Controls.OfType(Of TreeView).First()
                       All.SelectedNode = All.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Sales by Year")
                       ' The title is read from the data item of the page shown after the node is
                       ' selected.
                       Chosen = CType(CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage).DataItem, Renvetro.Data.PlanItem).Title
                       ' Panel1 of SplitContainer1 and Panel2 of SplitContainer2 are the panels
                       ' that Full Screen collapses and brings back.
                       Dim Tasks = CType(Desktop().Controls.Find("SplitContainer1", True)(0), SplitContainer)
                       Dim Outline = CType(Desktop().Controls.Find("SplitContainer2", True)(0), SplitContainer)
                       Item(Desktop(), "FullScreenToolStripButton").PerformClick()
                       ' Both collapse flags are joined with a space, so full screen reads "True
                       ' True" and restored reads "False False".
                       Full = Tasks.Panel1Collapsed & " " & Outline.Panel2Collapsed
                       Item(Desktop(), "FullScreenToolStripButton").PerformClick()
                       Restored = Tasks.Panel1Collapsed & " " & Outline.Panel2Collapsed
                       Item(Desktop(), "HomeToolStripButton").PerformClick()
                       ' The title and the view's type name are joined, and both are expected to
                       ' be "Home".
                       Home = Title() & " " & Desktop().CurrentView.GetType().Name
                       Item(Desktop(), "NextToolStripButton").PerformClick()
                       ' Next Task must change the title away from Home, and Previous Task must
                       ' bring back "Home".
                       Moved = Title()
                       Item(Desktop(), "BackToolStripButton").PerformClick()
                       Back = Title()
                       ' The Desktop options click is posted, so this step ends before the options
                       ' window opens. The next step finds that window and closes it.
                       Desktop().BeginInvoke(New MethodInvoker(AddressOf Item(Desktop(), "DesktopToolStripMenuItem").PerformClick))
                       Return True
                   End Function,
                   Function()
                       ' Options is set only once the desktop options window has been found.
                       Dim Window = StartupTests.OpenForm(Of Renvetro.Core.Windows.DesktopOptions)()
                       If Window Is Nothing Then Return False
                       Options = True
                       Window.Close()
                       Return True
                   End Function,
                   AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        Assert.Equal("Sales by Year", Chosen)
        Assert.Equal("True True", Full)
        Assert.Equal("False False", Restored)
        Assert.Equal("Home Home", Home)
        Assert.NotEqual("Home", Moved)
        Assert.Equal("Home", Back)
        Assert.True(Options)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
