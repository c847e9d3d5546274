Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Starts the whole program through StartupTests.RunProgram and works its desktop as a user would,
''' checking that an edit in one page reaches the workbook, the plan's settings and the other pages.
''' Each step passed to RunProgram returns False while the window it needs is missing, and returns
''' True once it has acted. StartupTests.Closes and AnswersNo end each run. Page selects an outline
''' node and returns the editor that the desktop then shows. Values are captured inside the steps
''' and asserted only after the program has ended. Each test clears the activation registry key
''' before and after it runs.
''' </summary>
<Collection("Wizard windows")>
Public Class EditorControllerTests

    ''' <summary>
    ''' The desktop form is looked up again on each call and is Nothing until it opens.
    ''' </summary>
    Private Shared Function Desktop() As Renvetro.Core.Windows.Desktop.Desktop
        Return StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
    End Function

    ' The editor of the page of the outline's node at Path (indexes from the top).
    Private Shared Function Page(ByVal ParamArray Path As Integer()) As Object
        ' Uses the first TreeView of the first document outline on the desktop.
        Dim Tree As TreeView = StartupTests.AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop()).First().Controls.OfType(Of TreeView).First()
        ' Path(0) is a top-level node and each later index is a child of the node before. So
        ' Page(2, 1) is the second child of the third top-level node. An empty Path throws here.
        Dim Node As TreeNode = Tree.Nodes(Path(0))
        For Each i As Integer In Path.Skip(1)
            Node = Node.Nodes(i)
        Next
        ' CurrentView is read right after the node is selected, so the desktop must switch pages
        ' during the selection itself.
        Tree.SelectedNode = Node
        Return CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage).Editor
    End Function

    ' Types Text into the table editor's active cell as its user does, ending with Enter.
    Private Shared Sub Type(ByVal Table As Renvetro.Tables.SSGear.Windows.Forms.TableEditor, ByVal Row As Integer, ByVal Column As Integer, ByVal Text As String)
        Dim View As SpreadsheetGear.Windows.Forms.WorkbookView = Table.WorkbookView
        View.RangeSelection = View.ActiveWorksheet.Cells(Row, Column)
        ' OnKeyPress is protected, so it is invoked by reflection. The first character starts
        ' in-cell editing, the way a typed key does. Text must not be empty.
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(View, {New KeyPressEventArgs(Text(0))})
        ' The in-cell editor is the first TextBox child of the view. The full text then replaces
        ' what the key press put there.
        Dim Editor As TextBox = View.Controls.OfType(Of TextBox).First()
        Editor.Text = Text
        ' Enter sent to the in-cell editor commits the entry to the selected cell.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Editor, {New KeyEventArgs(Keys.Enter)})
    End Sub

    ' From the program's start: a cell of the seed table typed in its page's table
    ' editor, and the chart page then draws the new value and the recalculated total.
    <Fact>
    Public Sub TableCellTypedIsDrawnOnTheChartPage()
        ' The False argument makes the delete quiet when the key is absent.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Data As DravoTec.WinForms.DataValues = Nothing, Total As Object = Nothing, Before As Double
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Page(2, 1)
                       Dim Range = StartupTests.Workbook(Desktop()).GetRangeItem("db_sales")
                       ' Rows(3).Cells(1) holds the total and Rows(1).Cells(1) holds the cell
                       ' about to be typed. Before is the total without that cell, so the new
                       ' total must be Before + 61000.
                       Before = CDbl(Range.Rows(3).Cells(1).Value) - CDbl(Range.Rows(1).Cells(1).Value)
                       ' StartRow + 1 and StartColumn + 1 address the range's second row and
                       ' second column, the same cell as Rows(1).Cells(1).
                       Type(CType(Page(2, 0), Renvetro.Tables.SSGear.Windows.Forms.TableEditor), Range.StartRow + 1, Range.StartColumn + 1, "61000")
                       Total = StartupTests.Workbook(Desktop()).GetRangeItem("db_sales").Rows(3).Cells(1).Value
                       ' The chart editor's InternalImplementationObject is cast to the chart
                       ' control to read its plotted data.
                       Data = CType(CType(Page(2, 1), Renvetro.Charts.CFX.Windows.Forms.ChartEditor).InternalImplementationObject, DravoTec.WinForms.Chart).Data
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo)

        Assert.Equal(Before + 61000.0, CDbl(Total))
        ' Every series is paired with every point, so 61000 may be drawn anywhere in the chart.
        Assert.Contains(61000.0, Enumerable.Range(0, Data.Series).SelectMany(Function(s) Enumerable.Range(0, Data.Points).Select(Function(p) Data(s, p))))
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' From the program's start: the table's options opened on the table item, the currency
    ' changed and applied; the plan's table setting, the table page's cells and the chart page take the new symbol.
    <Fact>
    Public Sub CurrencyChangedInTheTableOptionsIsShownInTheTable()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Shown As String = Nothing, Setting As Object = Nothing, ChartSymbol As String = Nothing
        ' Re-finds the options dialog on each call, so it is Nothing once the dialog closes.
        Dim Options = Function() StartupTests.OpenForm(Of Renvetro.Data.Fenbetix.Windows.Forms.OptionsDialog)()
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Page(2, 0)
                       ' The command is posted with BeginInvoke, so this step returns before the
                       ' settings command runs.
                       Desktop().BeginInvoke(New MethodInvoker(Sub() Desktop().Commands("settings").Execute(CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage).DataItem)))
                       Return True
                   End Function,
                   Function()
                       If Options() Is Nothing Then Return False
                       Options().SelectPage("currency")
                       Options().Controls.Find("uxCurrencySymbol", True)(0).Text = "€"
                       ' Button1 is pressed at once and OK is posted, so the dialog closes only
                       ' after this step has returned.
                       CType(Options().Controls.Find("Button1", True)(0), Button).PerformClick()
                       Options().BeginInvoke(New MethodInvoker(AddressOf CType(Options().Controls.Find("OK_Button", True)(0), Button).PerformClick))
                       Return True
                   End Function,
                   Function()
                       ' Waits until the options dialog has closed before reading the results.
                       If Options() IsNot Nothing Then Return False
                       Dim Range = StartupTests.Workbook(Desktop()).GetRangeItem("db_sales")
                       Dim Table = CType(Page(2, 0), Renvetro.Tables.SSGear.Windows.Forms.TableEditor)
                       ' Text is the cell's formatted display, which must begin with the new
                       ' symbol.
                       Shown = Table.WorkbookView.ActiveWorksheet.Cells(Range.StartRow + 1, Range.StartColumn + 1).Text
                       Setting = Desktop().DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups("TableSettings")("CurrencySymbol").Value
                       ChartSymbol = CType(Page(2, 1), Renvetro.Charts.CFX.Windows.Forms.ChartEditor).CurrencySymbol
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo)

        Assert.Equal("€", Setting)
        Assert.StartsWith("€", Shown)
        Assert.Equal("€", ChartSymbol)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    Private Shared Function MenuItems(ByVal Items As ToolStripItemCollection) As IEnumerable(Of ToolStripItem)
        ' Flattens the items depth first, each item before its drop-down children. Items without a
        ' drop-down add nothing more.
        Return Items.Cast(Of ToolStripItem).SelectMany(Function(i) {i}.Concat(If(TypeOf i Is ToolStripDropDownItem, MenuItems(CType(i, ToolStripDropDownItem).DropDownItems), {})))
    End Function

    ' From the program's start: Tools, Options, Printing opens the plan body's section
    ' settings; a headings font chosen there is kept in the open plan's section on OK.
    <Fact>
    Public Sub PrintingOptionsKeepTheSectionsHeadingsFont()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Shown As String = Nothing, Kept As Single
        Dim Dialog = Function() StartupTests.OpenForm(Of Renvetro.Data.Sections.Windows.Forms.SectionDialog)()
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       ' MenuStrip derives from ToolStrip, so the desktop's menus are searched
                       ' along with its toolbars.
                       Dim Printing = StartupTests.AllControls(Of ToolStrip)(Desktop()).SelectMany(Function(m) MenuItems(m.Items)).First(Function(i) i.Name = "PrintingToolStripMenuItem")
                       ' The click is posted so the step returns before the section dialog opens.
                       Desktop().BeginInvoke(New MethodInvoker(AddressOf Printing.PerformClick))
                       Return True
                   End Function,
                   Function()
                       If Dialog() Is Nothing Then Return False
                       ' The title is read before any change, so it shows which section the dialog
                       ' opened on.
                       Shown = Dialog().Item.Title
                       StartupTests.AllControls(Of Renvetro.Data.Sections.Windows.Forms.FontsControl)(Dialog()).First().HeadingsFont = New Drawing.Font("Arial", 17)
                       Dialog().DialogResult = DialogResult.OK
                       Return True
                   End Function,
                   Function()
                       ' Waits until no section dialog is left open.
                       If Application.OpenForms.OfType(Of Renvetro.Data.Sections.Windows.Forms.SectionDialog).Any() Then Return False
                       Kept = CType(Desktop().DocumentContext.CurrentDocument.ContentModel.Data.DataGroups("Sections")("PlanBody"), Renvetro.Data.Sections.SectionItem).HeadingsFont.Font.Size
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo)

        Assert.Equal("Plan Body", Shown)
        Assert.Equal(17.0F, Kept)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' From the program's start: the table page's context menu hides the chosen
    ' cell's column, and the chart page's toolbar hides its legend.
    <Fact>
    Public Sub TableAndChartPagesRunTheirEditorsMenuAndToolbar()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' Legend starts True, so if the chart step never reads it, the final assert False fails.
        Dim Hidden As Boolean, Legend As Boolean = True
        ' The item of the shown page's toolbars or of its editor's context menu that runs Command.
        Dim Run = Sub(Editor As Control, Command As String) CType(Desktop().CurrentView, Control).Controls.OfType(Of ToolStrip).Concat({Editor.ContextMenuStrip}.OfType(Of ToolStrip)).SelectMany(Function(t) MenuItems(t.Items)).FirstOrDefault(Function(i) Command.Equals(i.Tag))?.PerformClick()
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Dim Table = CType(Page(2, 0), Renvetro.Tables.SSGear.Windows.Forms.TableEditor)
                       ' Cells(1, 1) is zero-based, so it is cell B2.
                       Dim Cell = Table.WorkbookView.ActiveWorksheet.Cells(1, 1)
                       Table.WorkbookView.RangeSelection = Cell
                       Run(Table, "columnHide")
                       Hidden = Cell.EntireColumn.Hidden
                       Dim Chart = CType(Page(2, 1), Renvetro.Charts.CFX.Windows.Forms.ChartEditor)
                       Run(Chart, "legend")
                       Legend = Chart.UseLegend
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo)

        Assert.True(Hidden)
        Assert.False(Legend)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' From the program's start: with the table page shown and its grid focused,
    ' Edit, Cut clears the chosen cell, so the total drops, and Edit, Undo brings it back.
    <Fact>
    Public Sub EditMenuCutsAndUndoesInTheTablePage()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Cut As Object = Nothing, Undone As Object = Nothing
        Dim Edit = Function(Name As String) StartupTests.AllControls(Of ToolStrip)(Desktop()).SelectMany(Function(m) MenuItems(m.Items)).First(Function(i) i.Name = Name)
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Dim Table = CType(Page(2, 0), Renvetro.Tables.SSGear.Windows.Forms.TableEditor)
                       Dim Range = StartupTests.Workbook(Desktop()).GetRangeItem("db_sales")
                       ' This is Rows(2).Cells(1) of db_sales, one row below the cell that the
                       ' typing test changes.
                       Table.WorkbookView.RangeSelection = Table.WorkbookView.ActiveWorksheet.Cells(Range.StartRow + 2, Range.StartColumn + 1)
                       ' The grid is focused so that the Edit menu's Cut and Undo act on it.
                       Table.WorkbookView.Focus()
                       Edit("CutToolStripMenuItem").PerformClick()
                       Cut = StartupTests.Workbook(Desktop()).GetRangeItem("db_sales").Rows(3).Cells(1).Value
                       Edit("UndoToolStripMenuItem").PerformClick()
                       Undone = StartupTests.Workbook(Desktop()).GetRangeItem("db_sales").Rows(3).Cells(1).Value
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo)

        ' The total falls from 70000 to 50000, so the cut cell held 20000. Undo restores the
        ' 70000.
        Assert.Equal(50000.0, CDbl(Cut))
        Assert.Equal(70000.0, CDbl(Undone))
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' Remove Font Formatting on a topic drops its font tags in any letter case, and a topic
    ' that ends in a cut-off font tag is still done.
    <Fact>
    Public Sub RemoveFontFormattingDropsFontTagsOfAnyCase()
        Dim Command As New Renvetro.Core.Editor.Text.RemoveFormattingCommand("removeFormatting")
        Dim Topic As New Renvetro.Data.Fenbetix.TextItem With {.Text = "<p>Our <font size=""4"">bakery</font> sells bread.</p>"}
        Command.Execute(New Object() {Topic, "RemoveFontFormatting"})
        Assert.Equal("<p>Our bakery sells bread.</p>", Topic.Text)

        ' The text ends in an unclosed tag, cut off after "<FONT".
        Topic.Text = "<p>Our bakery sells bread.</p><FONT"
        ' Wait returns False if the command is still running after 10 seconds, so a run that never
        ' ends fails the test instead of blocking it.
        Assert.True(Threading.Tasks.Task.Run(Sub() Command.Execute(New Object() {Topic, "RemoveFontFormatting"})).Wait(10000))
    End Sub

End Class
