Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Each step lambda below returns False while what it waits for is not yet there, and True once it
''' has acted. Clearing the activation key before and after the run keeps activation state from
''' carrying between tests; passing False means a missing key is not an error.
''' </summary>
<Collection("Wizard windows")>
Public Class DesktopItemCommandsTests

    Private Shared Function Desktop() As Renvetro.Core.Windows.Desktop.Desktop
        Return StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
    End Function

    ''' <summary>
    ''' Searches the second level of every menu strip on the desktop, meaning the entries under each
    ''' top menu, and compares each text with its mnemonic ampersands removed. First throws if no
    ''' entry matches.
    ''' </summary>
    Private Shared Function MenuItem(ByVal Text As String) As ToolStripMenuItem
        Return StartupTests.AllControls(Of MenuStrip)(Desktop()).SelectMany(Function(m) m.Items.OfType(Of ToolStripMenuItem)).SelectMany(Function(i) i.DropDownItems.OfType(Of ToolStripMenuItem)).First(Function(i) i.Text.Replace("&", "") = Text)
    End Function

    ' From the program's start: the table chosen in the outline, Edit > Properties opens the
    ' properties dialog of the table's data group, as its command factory makes it.
    <Fact>
    Public Sub PropertiesFromTheMenuOpenTheDialogOfTheChosenItemsGroup()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Shown As Form = Nothing
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Dim Tree As TreeView = StartupTests.AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop()).First().Controls.OfType(Of TreeView).First()
                       ' This is the first child of the outline's third top node, the Sales
                       ' Forecast table that the title assertion below expects.
                       Tree.SelectedNode = Tree.Nodes(2).Nodes(0)
                       ' The click is posted with BeginInvoke rather than made directly, so this
                       ' step returns even if the click opens a modal dialog.
                       Desktop().BeginInvoke(New MethodInvoker(AddressOf MenuItem("Properties").PerformClick))
                       Return True
                   End Function,
                   Function()
                       ' Any open form implementing IPropertiesDialog counts. Shown is kept
                       ' outside the lambda for the assertions, and the dialog is closed so the
                       ' run can go on to closing the program.
                       Shown = Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(f) TypeOf f Is Renvetro.Data.Fenbetix.Windows.Forms.IPropertiesDialog)
                       If Shown Is Nothing Then Return False
                       Shown.Close()
                       Return True
                   End Function, AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        ' The dialog must be the table kind, and its item must be the table chosen in the outline.
        Assert.IsType(Of Renvetro.Data.Fenbetix.Windows.Forms.TableItemPropertiesDialog)(Shown)
        Assert.Equal("Sales Forecast", CType(Shown, Renvetro.Data.Fenbetix.Windows.Forms.IPropertiesDialog).Item.Title)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
