Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Walks the desktop's Help menu through a scripted run of the program. Each lambda given to
''' StartupTests.RunProgram is one step. A step returns False when the window it needs is not there,
''' and True once it has acted. Menu items are private fields of the desktop and are clicked through
''' BeginInvoke. The xUnit collection keeps this test from running at the same time as the other
''' tests in "Wizard windows".
''' </summary>
<Collection("Wizard windows")>
Public Class HelpWindowsTests

    Private Shared Sub Choose(ByVal Desktop As Form, ByVal Name As String)
        ' The field name is the item name with a leading underscore, e.g.
        ' "_AboutToolStripMenuItem"; a wrong name makes GetField return Nothing and GetValue
        ' throw.
        Dim Item As ToolStripMenuItem = CType(Desktop.GetType().GetField("_" & Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Desktop), ToolStripMenuItem)
        ' BeginInvoke queues the click on the desktop's thread and returns at once, so a modal
        ' dialog that the click opens does not hold up the step.
        Desktop.BeginInvoke(New MethodInvoker(AddressOf Item.PerformClick))
    End Sub

    ' From the program's start, on its trial: Help > About shows no serial and the version
    ' that Check for Updates shows; Help > Upgrade Product refuses a serial the product cannot
    ' verify and stays open, and leaves no upgrade behind when cancelled; each window is disposed.
    <Fact>
    Public Sub AboutUpgradeAndUpdatesFromTheDesktopsMenus()
        ' With False, DeleteSubKeyTree does not throw when the key is absent, so the cleanup works
        ' on a machine with no activation stored.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Shown As New List(Of Form), Version As String = Nothing, Serial As String = Nothing, Refused As String = Nothing, StaysOpen As Boolean, Upgraded As Boolean, Checked As String = Nothing
        ' These are lookups, not forms: each call finds the window as it is at that moment, or
        ' gives Nothing once it has closed.
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        Dim Upgrade = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.UpgradeWindow)()
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Choose(Desktop(), "AboutToolStripMenuItem")
                       Return True
                   End Function,
                   Function()
                       Dim About = StartupTests.OpenForm(Of Renvetro.Core.Windows.AboutBox)()
                       If About Is Nothing Then Return False
                       Version = About.Controls.Find("LabelVersion", True)(0).Text
                       Serial = About.Controls.Find("TextBoxSerialNumber", True)(0).Text
                       About.Close()
                       Shown.Add(About)
                       Choose(Desktop(), "UpgradeToolStripMenuItem")
                       Return True
                   End Function,
                   Function()
                       If Upgrade() Is Nothing Then Return False
                       ' A 20-digit serial that the product cannot verify; the next step waits for
                       ' the refusal box that it causes.
                       Upgrade().Controls.Find("SerialNumberInput1", True)(0).Text = "12345123451234512345"
                       Dim Unlock As Button = Upgrade().Controls.Find("ButtonUnlock", True)(0)
                       Upgrade().BeginInvoke(New MethodInvoker(AddressOf Unlock.PerformClick))
                       Return True
                   End Function,
                   Function()
                       ' MessageBox() is called again for each use, so the Text read and the Close
                       ' both act on the box that is currently open.
                       If ActivatorTests.MessageBox() Is Nothing Then Return False
                       Refused = ActivatorTests.MessageBox().Text
                       ActivatorTests.MessageBox().Close()
                       Return True
                   End Function,
                   Function()
                       ' This waits until the refusal box is gone, so StaysOpen describes the
                       ' upgrade window after the refusal.
                       If ActivatorTests.MessageBox() IsNot Nothing Then Return False
                       StaysOpen = Upgrade() IsNot Nothing
                       Shown.Add(Upgrade())
                       Dim Cancel As Button = Upgrade().Controls.Find("ButtonCancel", True)(0)
                       Upgrade().BeginInvoke(New MethodInvoker(AddressOf Cancel.PerformClick))
                       Return True
                   End Function,
                   Function()
                       ' This step runs only once Cancel has closed the upgrade window; a message
                       ' box appearing then would count as an upgrade.
                       If Upgrade() IsNot Nothing Then Return False
                       Upgraded = ActivatorTests.MessageBox() IsNot Nothing
                       Choose(Desktop(), "UpdatesToolStripMenuItem")
                       Return True
                   End Function,
                   Function()
                       Dim Updates = StartupTests.OpenForm(Of Renvetro.Updates.UpdateWindow)()
                       If Updates Is Nothing Then Return False
                       Checked = Updates.Controls.Find("LabelVersion", True)(0).Text
                       Updates.Close()
                       Shown.Add(Updates)
                       Return True
                   End Function,
                   AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)
        ' The program disposes the dialogs it closed, leaving none to the finalizer.
        Assert.True(Shown.TrueForAll(Function(f) f.IsDisposed))

        ' On the trial the About box shows an empty serial.
        Assert.Equal("", Serial)
        Assert.Equal("Serial Number Invalid", Refused)
        Assert.True(StaysOpen)
        Assert.False(Upgraded)
        ' The About label adds a "Version: " prefix that the updates window's label lacks; the
        ' rest must match.
        Assert.Equal(Version, "Version: " & Checked)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
