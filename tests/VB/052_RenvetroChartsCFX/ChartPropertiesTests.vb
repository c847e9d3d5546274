Imports System.ComponentModel
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Renvetro.Charts.CFX.Windows.Forms
Imports Xunit

<Collection("Wizard windows")>
Public Class ChartPropertiesTests

    ' From the program's start: on the Sales by Year page in its custom format, the
    ' chart's Custom Properties shows the chart's settings; an area look chosen there is kept in
    ' the chart item's custom format when another item is chosen, and drawn when it comes back.
    <Fact>
    Public Sub CustomPropertiesChangeTheChartAndStayInItsCustomFormat()
        ' Activation state left in the current user's registry is removed before the program
        ' starts and again at the end. False means no error is raised if the key is absent.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' Kept and Shown are nullable, so a step that never sets them leaves Nothing, and
        ' Assert.True fails on that.
        Dim Item As Renvetro.Data.Fenbetix.ChartItem = Nothing, Tabs As String = Nothing, Kept, Shown As Boolean?, Returned As Boolean
        ' The desktop and its outline tree are looked up again on every call rather than held,
        ' since each step runs on a later tick.
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        Dim Tree = Function() StartupTests.AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop()).First().Controls.OfType(Of TreeView).First()
        Dim Area = Function(e As ChartEditor) CType(e.InternalImplementationObject, DravoTec.WinForms.Chart).AllSeries.Gallery = DravoTec.WinForms.Gallery.Area
        Dim Dialog = Function() Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(f) f.Text = "Chart Properties")
        ' The step functions follow StartsAPlan in order. Each one returns False until it can act,
        ' and Closes and AnswersNo end the run.
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       ' Node 2's child 1 is the Sales by Year page. The same path is used again
                       ' to return to it.
                       Tree().SelectedNode = Tree().Nodes(2).Nodes(1)
                       Dim Page = CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage)
                       Dim Editor = CType(Page.Editor, ChartEditor)
                       Item = CType(Page.DataItem, Renvetro.Data.Fenbetix.ChartItem)
                       Editor.UseCustomFormat = True
                       ' The command is posted, so this step returns before the dialog opens.
                       ' Returned becomes True only after Execute has come back.
                       Desktop().BeginInvoke(New MethodInvoker(Sub()
                                                                   Editor.Commands.Item("customProperties").Execute()
                                                                   Returned = True
                                                               End Sub))
                       Return True
                   End Function,
                   Function()
                       ' While no dialog is up, the step waits. If the command has already
                       ' returned without one, the step passes, Tabs stays Nothing and the
                       ' assertion fails rather than the run timing out.
                       If Dialog() Is Nothing Then Return Returned
                       Dim Pages = StartupTests.AllControls(Of TabControl)(Dialog()).First()
                       Tabs = String.Join(",", Pages.TabPages.Cast(Of TabPage).Select(Function(p) p.Text))
                       Dim Grid = CType(Pages.TabPages(0).Controls(0), PropertyGrid)
                       ' Gallery is set through the object's property descriptor, as the property
                       ' grid would set it, and the dialog is then accepted.
                       TypeDescriptor.GetProperties(Grid.SelectedObject)("Gallery").SetValue(Grid.SelectedObject, DravoTec.WinForms.Gallery.Area)
                       Dialog().AcceptButton.PerformClick()
                       Return True
                   End Function,
                   Function()
                       If Dialog() IsNot Nothing Then Return False
                       ' With the page left, Kept is read from the item's stored custom format
                       ' text. The page is then shown again, and its chart is checked for the Area
                       ' gallery.
                       Tree().SelectedNode = Tree().Nodes(1)
                       Kept = Item.UseCustomFormat AndAlso Item.CustomFormat.Contains("<GALLERY>Area</GALLERY>")
                       Tree().SelectedNode = Tree().Nodes(2).Nodes(1)
                       Shown = Area(CType(CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage).Editor, ChartEditor))
                       Return True
                   End Function,
                   AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        Assert.Equal("Series,X Axis,Y Axis,Legend", Tabs)
        Assert.True(Kept)
        Assert.True(Shown)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' From the program's start: the Sales by Year page, its series made areas in its
    ' custom format, gets the colour set Earth tones from Edit > Properties; after OK the chart is
    ' drawn at once in that colour set and still in its custom format, and so again when the page
    ' is left and shown again.
    <Fact>
    Public Sub ColourSetIsDrawnAtOnceInTheCustomFormat()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' Returned holds a Look string here, unlike the Boolean of the same name in the test
        ' above.
        Dim AtOnce As String = Nothing, Returned As String = Nothing, Closed As Boolean
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        Dim Tree = Function() StartupTests.AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop()).First().Controls.OfType(Of TreeView).First()
        Dim Page = Function() CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage)
        Dim Chart = Function() CType(CType(Page().Editor, ChartEditor).InternalImplementationObject, DravoTec.WinForms.Chart)
        ' The palette, the gallery and the custom-format flag are joined into one string, for
        ' example "DravoTec6.EarthTones,Area,True", so all three are compared together.
        Dim Look = Function() String.Join(",", Chart().Palette, Chart().AllSeries.Gallery, CType(Page().Editor, ChartEditor).UseCustomFormat)
        Dim Dialog = Function() Application.OpenForms.OfType(Of Renvetro.Data.Fenbetix.Windows.Forms.ChartItemPropertiesDialog).FirstOrDefault()
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Tree().SelectedNode = Tree().Nodes(2).Nodes(1)
                       CType(Page().Editor, ChartEditor).UseCustomFormat = True
                       ' Areas are set on the chart directly before Properties is opened. The
                       ' assertions require them to survive the colour change.
                       Chart().AllSeries.Gallery = DravoTec.WinForms.Gallery.Area
                       Desktop().BeginInvoke(New MethodInvoker(Sub()
                                                                   ' The menu click is posted, and Closed turns True
                                                                   ' only once PerformClick has returned.
                                                                   StartupTests.MenuItem(Desktop(), "Properties").PerformClick()
                                                                   Closed = True
                                                               End Sub))
                       Return True
                   End Function,
                   Function()
                       ' Waits for the dialog. If the click already returned without one, the step
                       ' passes and AtOnce later fails.
                       If Dialog() Is Nothing Then Return Closed
                       ' The first combo box is taken as the colour-set choice and set to
                       ' EarthTones by value.
                       StartupTests.AllControls(Of ComboBox)(Dialog()).First().SelectedValue = Renvetro.Data.Fenbetix.ChartItem.ChartColorSets.EarthTones
                       Dialog().AcceptButton.PerformClick()
                       Return True
                   End Function,
                   Function()
                       ' The look is read only after the dialog's click has returned, then again
                       ' after the page is left and shown again.
                       If Not Closed Then Return False
                       AtOnce = Look()
                       Tree().SelectedNode = Tree().Nodes(1)
                       Tree().SelectedNode = Tree().Nodes(2).Nodes(1)
                       Returned = Look()
                       Return True
                   End Function,
                   AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        Assert.Equal("DravoTec6.EarthTones,Area,True", AtOnce)
        Assert.Equal("DravoTec6.EarthTones,Area,True", Returned)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' Each colour set a chart item can choose (ChartColors 1 to 10, as the chart editor
    ' controller applies it) draws the chart's bar in its own colour.
    <Fact>
    Public Sub EachColourSetDrawsInItsOwnColours()
        ' The export is read at half width and two-thirds height. For a 400 by 300 picture that
        ' point is (200, 200).
        Using Editor As New ChartEditor With {.Size = New Drawing.Size(400, 300)}
            Dim Chart = CType(Editor.InternalImplementationObject, DravoTec.WinForms.Chart)
            Chart.Gallery = DravoTec.WinForms.Gallery.Bar
            Chart.Data.Series = 1
            Chart.Data.Points = 1
            ' A single bar of value 10 is drawn for every colour code.
            Chart.Data(0, 0) = 10
            Dim Colours As New List(Of Integer)
            For Code As Integer = 1 To 10
                ' Codes 1 to 10 go through ChartColors, as the controller applies them, and each
                ' draw is exported and sampled.
                Editor.ChartColors = Code
                Dim Picture As New IO.MemoryStream
                Chart.Export(DravoTec.WinForms.FileFormat.Bitmap, Picture)
                Using Drawn As New Drawing.Bitmap(Picture)
                    Colours.Add(Drawn.GetPixel(Drawn.Width \ 2, Drawn.Height * 2 \ 3).ToArgb())
                End Using
            Next
            ' Ten distinct pixel colours mean that no two codes drew the bar in the same colour.
            Assert.Equal(10, Colours.Distinct().Count())
        End Using
    End Sub

End Class
