Imports System.Configuration
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Renvetro.Activation
Imports Xunit

<Collection("Wizard windows")>
Public Class ActivatorTests

    ''' <summary>
    ''' Plays the user: every tick runs the first action whose window is up, until none are left.
    ''' Clicks are posted, so a message box they open is answered by a later tick. An action that
    ''' fails, or a window not up within three minutes of the step before, fails the test: later
    ''' ticks close this thread's windows from the top, each once the one above is gone (the desktop
    ''' once no other loop runs), as a user would (a question answered No), so the program ends its
    ''' run normally, and disposing the timer the test gets back throws the failure.
    ''' </summary>
    Friend Shared Function Script(ByVal ParamArray Actions As Func(Of Boolean)()) As Timer
        Dim Pending As New Queue(Of Func(Of Boolean))(Actions)
        Dim Deadline As Date = Date.Now.AddMinutes(3)
        Dim Timer As New ScriptTimer With {.Interval = 150}
        Dim Asked As New List(Of Form)
        AddHandler Timer.Tick, Sub()
                                   If Timer.Failure IsNot Nothing Then
                                       Dim Open As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso Not f.InvokeRequired)
                                       If Open Is Nothing Then Timer.Stop() : Return
                                       If Not Open.Modal AndAlso Loops() > 1 Then Open.BeginInvoke(New MethodInvoker(AddressOf Open.Refresh)) : Return
                                       If Asked.Contains(Open) Then Return
                                       Asked.Add(Open)
                                       Dim No As Button = StartupTests.AllControls(Of Button)(Open).FirstOrDefault(Function(b) b.Text = "No")
                                       Open.BeginInvoke(New MethodInvoker(Sub() If No IsNot Nothing Then No.PerformClick() Else Open.Close()))
                                       Return
                                   End If
                                   If Pending.Count = 0 Then Timer.Stop() : Return
                                   Try
                                       If Date.Now > Deadline Then Throw New TimeoutException("The scripted window did not come up.")
                                       If Pending.Peek()() Then Pending.Dequeue() : Deadline = Date.Now.AddMinutes(3)
                                   Catch Failure As Exception
                                       Timer.Failure = Failure
                                       Timer.Interval = 1000
                                   End Try
                               End Sub
        Timer.Start()
        Return Timer
    End Function

    Friend Class ScriptTimer
        Inherits Timer
        Public Failure As Exception

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            If disposing AndAlso Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
        End Sub
    End Class

    Friend Shared Function Find(Of T As Control)(ByVal Parent As Control) As T
        For Each Child As Control In Parent.Controls
            If TypeOf Child Is T AndAlso Child.Visible Then Return DirectCast(Child, T)
            Dim Found As T = Find(Of T)(Child)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    Friend Shared Function Click(ByVal Window As Form, ByVal Text As String) As Boolean
        Dim Button As Button = Window.Controls.Find("WizardNavigator", True)(0).Controls(0).Controls.OfType(Of Button).Single(Function(b) b.Text = Text)
        Window.BeginInvoke(New MethodInvoker(AddressOf Button.PerformClick))
        Return True
    End Function

    ' The message loops this tick runs in: the program's own and one for each modal window above
    ' it, which ends only after its window has gone. Under Mono a desktop closed inside another
    ' loop ends that loop instead of its own, and the program waits for ever.
    Friend Shared Function Loops() As Integer
        Return New Diagnostics.StackTrace().GetFrames().Count(Function(f) f.GetMethod().Name = "RunLoop" AndAlso f.GetMethod().DeclaringType Is GetType(Application))
    End Function

    Friend Shared Function MessageBox() As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso Not f.InvokeRequired)
    End Function

    Private Shared Function Window() As ActivationWindow
        Return Application.OpenForms.OfType(Of ActivationWindow).SingleOrDefault(Function(f) Not f.InvokeRequired)
    End Function

    Private Shared Function Offered() As String
        Return String.Join(",", Find(Of Intro)(Window()).GoodChoices.Select(Function(c) c.Key))
    End Function

    <Fact>
    Public Sub InternetIsRefusedAndLaterCountsARunWhileRunsRemain()
        Dim data As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Using server As New LocalServices.Server(0, data, data)
            server.Start()
            Dim settings = CType(GetType(Activator).Assembly.GetType("Renvetro.Activation.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
            settings("Renvetro_Activation_Server_Activation_Services") = server.Url & "Activation/Services.asmx"
            Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
            Dim Helper As New ActivationHelper("12345123451234512345", "1", "2")
            Dim activator As New Activator With {.SerialNumber = "12345123451234512345", .ProductName = "Planner"}

            Dim Choices As String = Nothing, Refusal As String = Nothing, LaterText As String = Nothing
            Using Script(Function() Window() IsNot Nothing AndAlso Find(Of Intro)(Window()) IsNot Nothing AndAlso Click(Window(), "Next >"),
                         Function() Find(Of Internet)(Window()) IsNot Nothing AndAlso Click(Window(), "Next >"),
                         Function()
                             ' The refusal is shown in a message box over the wizard.
                             Dim Box As Form = MessageBox()
                             If Box Is Nothing Then Return False
                             Refusal = Box.Text
                             Box.Close()
                             Return True
                         End Function,
                         Function() Find(Of Internet)(Window()) IsNot Nothing AndAlso Click(Window(), "< Back"),
                         Function()
                             If Find(Of Intro)(Window()) Is Nothing Then Return False
                             Choices = Offered()
                             Find(Of Intro)(Window()).SelectedKey = "Later"
                             Return Click(Window(), "Next >")
                         End Function,
                         Function()
                             If Find(Of Later)(Window()) Is Nothing Then Return False
                             LaterText = Find(Of Later)(Window()).Controls("LabelHeader").Text
                             Return Click(Window(), "Finish")
                         End Function)
                Assert.True(activator.Go(Nothing))
            End Using
            Assert.Equal("Activation Failed", Refusal)
            Assert.Equal("Internet,Telephone,Later", Choices)
            Assert.Contains("will run 10 more times", LaterText)
            Assert.Equal(ActivationHelper.GracePeriod - 1, Helper.Remaining)
            Assert.False(Helper.IsActivated("12345123451234512345"))

            ' With every free run used, Later is no longer offered and closing the wizard stops
            ' the program.
            While Helper.Remaining > 0
                Helper.UseRemaining()
            End While
            Using Script(Function()
                             If Window() Is Nothing Then Return False
                             Choices = Offered()
                             Return Click(Window(), "Close")
                         End Function)
                Assert.False(activator.Go(Nothing))
            End Using
            Assert.Equal("Internet,Telephone", Choices)
            Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        End Using
        Directory.Delete(data, True)
    End Sub

End Class
