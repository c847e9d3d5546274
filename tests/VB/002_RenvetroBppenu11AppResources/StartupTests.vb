Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Renvetro.Minibrowser
Imports Xunit

''' <summary>
''' xUnit runs the tests of one collection one after another, so this test's windows never overlap
''' those of the other tests in "Wizard windows".
''' </summary>
<Collection("Wizard windows")>
Public Class AppResourcesStartupTests

    Private Shared Function SerialDialog() As Form
        ' This returns Nothing until the dialog is visible, which lets a script step report that
        ' it is not ready yet.
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "Serial Number" AndAlso f.Visible)
    End Function

    Private Shared Function Press(ByVal Window As Form, ByVal Text As String) As Boolean
        ' Single throws unless exactly one direct child button has this text. BeginInvoke queues
        ' the click, so a modal window the click opens does not block the step, and returning True
        ' ends that step.
        Dim Button As Button = Window.Controls.OfType(Of Button).Single(Function(b) b.Text = Text)
        Window.BeginInvoke(New MethodInvoker(AddressOf Button.PerformClick))
        Return True
    End Function

    <Fact>
    Public Sub StartStopsAtTheSerialGateWithoutAValidSerial()
        ' The process-wide renderer is saved here and put back after Main returns, so whatever
        ' Main leaves in it does not reach other tests.
        Dim Renderer As ToolStripRenderer = ToolStripManager.Renderer
        Dim Refusal As String = Nothing
        ' Each step returns False while its window is not shown yet. The order is: type a serial
        ' and press OK, record and close the refusal box, then cancel the serial dialog.
        ActivatorTests.Script(
            Function()
                Dim Dialog As Form = SerialDialog()
                If Dialog Is Nothing Then Return False
                ' This 20-digit serial is one the test expects to be refused.
                Dialog.Controls.OfType(Of MaskedTextBox).Single().Text = "12345123451234512345"
                Return Press(Dialog, "OK")
            End Function,
            Function()
                Dim Box As Form = ActivatorTests.MessageBox()
                If Box Is Nothing Then Return False
                Refusal = Box.Text
                Box.Close()
                Return True
            End Function,
            Function() SerialDialog() IsNot Nothing AndAlso Press(SerialDialog(), "Cancel"))

        Dim Program As Assembly = Assembly.Load("Renvetro.Bppenu11.AppResources")
        ' Main is static and takes no arguments, hence the two Nothing arguments to Invoke; the
        ' scripted steps drive its dialogs while it runs.
        Program.GetType("Renvetro.Bppenu11.AppResources.Startup").GetMethod("Main").Invoke(Nothing, Nothing)

        ' The typed serial can't be verified, and cancelling ends the start before the browser.
        Assert.Equal("Serial Number Invalid", Refusal)
        Assert.Empty(Application.OpenForms.OfType(Of BrowserWindow))
        ToolStripManager.Renderer = Renderer
    End Sub

End Class
