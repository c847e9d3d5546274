Imports System.Linq
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

<Collection("Wizard windows")>
Public Class EditorPageTests

    Private Shared Function Desktop() As Renvetro.Core.Windows.Desktop.Desktop
        Return DesktopPagesTests.Desktop()
    End Function

    Private Shared Function Tree() As TreeView
        Return DesktopPagesTests.Tree()
    End Function

    Private Shared Function Page() As Renvetro.Core.Editor.EditorPage
        Return DesktopPagesTests.Page()
    End Function

    ' Posts a click on the item of the desktop's menus named Name.
    Private Shared Function Clicks(ByVal Name As String) As Boolean
        Dim Item = StartupTests.AllControls(Of MenuStrip)(Desktop()).First().Items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripMenuItem)).First(Function(i) i.Name = Name)
        Desktop().BeginInvoke(New MethodInvoker(AddressOf Item.PerformClick))
        Return True
    End Function

    Private Shared Function Clicks(Of T As Form)(ByVal Name As String) As Boolean
        Return DesktopPagesTests.Clicks(Of T)(Name)
    End Function

    ' The Edit menu opened with the shown page's editor focused, as "entry=enabled" for each of its
    ' editing entries, beside the same from that editor's commands.
    Private Shared Function EditMenu() As String()
        Dim Ids = {"undo", "redo", "cut", "copy", "paste", "pasteSpecial", "delete", "rename", "selectAll", "promote", "demote", "moveUp", "moveDown"}
        Dim Edit = StartupTests.AllControls(Of MenuStrip)(Desktop()).First().Items.OfType(Of ToolStripMenuItem).First(Function(m) m.Name = "EditToolStripMenuItem")
        CType(Page().Editor, Control).Focus()
        Edit.ShowDropDown()
        Dim Shown = Ids.Select(Function(Id) Id & "=" & Edit.DropDownItems(Char.ToUpper(Id(0)) & Id.Substring(1) & "ToolStripMenuItem").Enabled).ToArray()
        Edit.HideDropDown()
        Return {String.Join(" ", Shown), String.Join(" ", Ids.Select(Function(Id) Id & "=" & Page().Editor.Commands(Id).Enabled()))}
    End Function

    ' The buttons of the shown page's toolbars that its user can't see: off the page, their strip
    ' or what holds it, in its overflow, or under another strip.
    Private Shared Function Hidden() As String()
        Dim Strips = StartupTests.AllControls(Of ToolStrip)(Page()).Where(Function(s) s.Visible).ToList()
        Dim Area = Function(c As Control) c.RectangleToScreen(c.ClientRectangle)
        Return (From s In Strips From i In s.Items.Cast(Of ToolStripItem)() Where i.Available
                Let r = s.RectangleToScreen(i.Bounds)
                Where i.Placement <> ToolStripItemPlacement.Main OrElse Not Area(s).Contains(r) OrElse Not Area(s.Parent).Contains(r) OrElse Not Area(Page()).Contains(r) OrElse Strips.Any(Function(t) t IsNot s AndAlso Area(t).IntersectsWith(r))
                Select s.Name & "." & i.Name).ToArray()
    End Function

    ' From the program's start: with the editor of the topic, table, chart and an
    ' inserted org chart's page focused, the Edit menu opens, each entry enabled as that editor's
    ' command says, and the program goes on.
    <Fact>
    Public Sub EditMenuOpensOnEachPageAsItsEditorSays()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Menus As New List(Of String())
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       For Each Node In {Tree().Nodes(1).Nodes(0), Tree().Nodes(2).Nodes(0), Tree().Nodes(2).Nodes(1)}
                           Tree().SelectedNode = Node
                           Menus.Add(EditMenu())
                       Next
                       Return Clicks("OrganizationalCharts")
                   End Function,
                   Function() Clicks(Of Renvetro.Outline.FormInsert)("ButtonOk"),
                   Function()
                       If StartupTests.OpenForm(Of Renvetro.Outline.FormInsert)() IsNot Nothing OrElse Not TypeOf Page().Editor Is Renvetro.TreeCharts.Windows.Forms.TreeChartEditor Then Return False
                       Menus.Add(EditMenu())
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo)

        Assert.Equal(4, Menus.Count)
        For Each Menu In Menus
            Assert.Equal(Menu(1), Menu(0))
        Next
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' From the program's start: an org chart inserted from the menu has the tree chart
    ' editor's context menu, whose Insert puts a name under the chosen box; the editor's toolbar
    ' shows all its buttons.
    <Fact>
    Public Sub OrgChartPageMenuInsertsUnderTheChosenBox()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Editor As Renvetro.TreeCharts.Windows.Forms.TreeChartEditor = Nothing, Shown As String() = Nothing
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function() Desktop() IsNot Nothing AndAlso Clicks("OrganizationalCharts"),
                   Function() Clicks(Of Renvetro.Outline.FormInsert)("ButtonOk"),
                   Function()
                       If StartupTests.OpenForm(Of Renvetro.Outline.FormInsert)() IsNot Nothing OrElse Not TypeOf Page().Editor Is Renvetro.TreeCharts.Windows.Forms.TreeChartEditor Then Return False
                       Editor = CType(Page().Editor, Renvetro.TreeCharts.Windows.Forms.TreeChartEditor)
                       Shown = Hidden()
                       Dim Insert = Editor.ContextMenuStrip.Items.Cast(Of ToolStripItem).First(Function(i) "insertName".Equals(i.Tag))
                       Desktop().BeginInvoke(New MethodInvoker(AddressOf Insert.PerformClick))
                       Return True
                   End Function,
                   Function()
                       Dim Name = StartupTests.OpenForm(Of Renvetro.TreeCharts.Windows.Forms.InsertName)()
                       If Name Is Nothing Then Return False
                       Name.Controls.Find("TextBox1", True)(0).Text = "Ann Lee"
                       Return Clicks(Of Renvetro.TreeCharts.Windows.Forms.InsertName)("OK_Button")
                   End Function,
                   Function() StartupTests.OpenForm(Of Renvetro.TreeCharts.Windows.Forms.InsertName)() Is Nothing AndAlso StartupTests.Closes(), AddressOf StartupTests.AnswersNo)

        Assert.Equal("Ann Lee", Editor.Model.Nodes(0).Nodes(0).Title)
        Assert.Empty(Shown)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' From the program's start: every button of the toolbars of the topic, table and
    ' chart pages is in sight.
    <Fact>
    Public Sub EveryToolbarButtonOfTheTopicTableAndChartPagesIsShown()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Shown As New List(Of String)
        Dim Nodes = Function() {Tree().Nodes(1).Nodes(0), Tree().Nodes(2).Nodes(0), Tree().Nodes(2).Nodes(1)}
        ' Step i notes what the page shown by the step before hides, and shows the i-th page.
        Dim Shows = Function(i As Integer) New Func(Of Boolean)(Function()
                                                                     If Desktop() Is Nothing Then Return False
                                                                     If i > 0 Then Shown.Add(String.Join(" ", Hidden()))
                                                                     If i < 3 Then Tree().SelectedNode = Nodes()(i)
                                                                     Return True
                                                                 End Function)
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan, Shows(0), Shows(1), Shows(2), Shows(3), AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        Assert.Equal({"", "", ""}, Shown)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
