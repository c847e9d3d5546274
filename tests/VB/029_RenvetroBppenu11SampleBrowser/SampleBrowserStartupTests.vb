Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Renvetro.SampleBrowser
Imports Xunit

''' <summary>
''' xUnit runs the tests in one collection one after another, so the windows that different tests
''' open don't overlap.
''' </summary>
<Collection("Wizard windows")>
Public Class SampleBrowserStartupTests

    Private Shared Function SerialDialog() As Form
        ' The serial prompt is found by its title and must be visible.
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "Serial Number" AndAlso f.Visible)
    End Function

    Private Shared Function Press(ByVal Window As Form, ByVal Text As String) As Boolean
        Dim Button As Button = Window.Controls.OfType(Of Button).Single(Function(b) b.Text = Text)
        ' The click is posted to the window's message loop, so it runs after this step returns and
        ' not inside the step's own call.
        Window.BeginInvoke(New MethodInvoker(AddressOf Button.PerformClick))
        Return True
    End Function

    <Fact>
    Public Sub StartPassesThePdfCheckAndStopsAtTheSerialGate()
        ' The renderer is saved and restored at the end, because the program's start can replace
        ' this process-wide setting.
        Dim Renderer As ToolStripRenderer = ToolStripManager.Renderer
        Dim PdfCheck As String = Nothing, Refusal As String = Nothing
        Using ActivatorTests.Script(
            Function()
                ' No PDF handler is registered here: the user goes on without one.
                Dim Box As Form = ActivatorTests.MessageBox()
                If Box Is Nothing Then Return False
                PdfCheck = Box.Text
                Return Press(Box, "OK")
            End Function,
            Function()
                Dim Dialog As Form = SerialDialog()
                If Dialog Is Nothing Then Return False
                ' A 20-digit serial is typed into the masked box; the expected refusal shows that
                ' it is rejected.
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

            ' Main is invoked with no arguments.
            Assembly.Load("Renvetro.Bppenu11.SampleBrowser").GetType("Renvetro.Bppenu11.SampleBrowser.Startup").GetMethod("Main").Invoke(Nothing, Nothing)
        End Using

        ' The typed serial can't be verified, and cancelling ends the start before the browser.
        Assert.Equal("Acrobat Required", PdfCheck)
        Assert.Equal("Serial Number Invalid", Refusal)
        Assert.Empty(Application.OpenForms.OfType(Of SampleBrowserWindow))
        ToolStripManager.Renderer = Renderer
    End Sub

End Class
