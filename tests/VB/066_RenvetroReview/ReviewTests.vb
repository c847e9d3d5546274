Imports System.Linq
Imports System.Windows.Forms
Imports Renvetro.Fact
Imports Renvetro.Review
Imports Xunit

''' <summary>
''' Sharing the "Wizard windows" collection keeps this test from running at the same time as the
''' registration wizard tests.
''' </summary>
<Collection("Wizard windows")>
Public Class ReviewTests

    ''' <summary>
    ''' Counts HandleEvent calls; set as a review's Help, it shows whether a click on that review's
    ''' help link reached the handler.
    ''' </summary>
    Private Class HelpShown
        Implements Renvetro.Events.IEventHandler(Of EventArgs)
        Public Count As Integer
        Public Sub HandleEvent(ByVal Sender As Object, ByVal e As EventArgs) Implements Renvetro.Events.IEventHandler(Of EventArgs).HandleEvent
            Count += 1
        End Sub
    End Class

    ' The Review window shows each enabled review passed or failed, from its facts; a failed
    ' review offers its help, and a fact that changes while shown turns the review around.
    <Fact>
    Public Sub ReviewsAreShownPassedOrFailedFromTheirFacts()
        ' Cash starts False, so the "Cash" review fails at first; it is set True later, while the
        ' window is still open.
        Dim Cash As New StaticFact(False)
        Dim Help As New HelpShown
        Dim Reviewer As New Reviewer
        Reviewer.Reviews.Add(New Renvetro.Review.Review With {.Description = "Sales", .SuccessText = "Sales are set.", .FailureText = "No sales.", .Condition = New StaticFact(True)})
        Reviewer.Reviews.Add(New Renvetro.Review.Review With {.Description = "Cash", .SuccessText = "Cash stays positive.", .FailureText = "Cash runs out.", .Condition = Cash, .Help = Help})
        ' EnabledCondition False keeps "Loans" off the window, which is why only two results are
        ' expected.
        Reviewer.Reviews.Add(New Renvetro.Review.Review With {.Description = "Loans", .Condition = New StaticFact(True), .EnabledCondition = New StaticFact(False)})

        Dim Shown As String() = Nothing, HelpLinks As Boolean() = Nothing, After As String = Nothing
        ' The views are re-read from the open "Review" form on every call, taken from the children
        ' of its first control.
        Dim Views = Function() Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "Review").Controls(0).Controls.OfType(Of ReviewView).ToArray()
        Dim Result = Function(View As ReviewView) CType(View.Controls.Find("HtmlViewResult", True)(0), Renvetro.HtmlContent.HtmlView).Html
        ActivatorTests.Script(
            Function()
                If Not Application.OpenForms.Cast(Of Form).Any(Function(f) f.Text = "Review") Then Return False
                Shown = Views().Select(Result).ToArray()
                HelpLinks = Views().Select(Function(v) v.Controls.Find("LinkLabelHelp", True)(0).Visible).ToArray()
                ' OnLinkClicked is not public, so it is invoked by reflection to stand for a click
                ' on the second view's help link; the handler's count must then be 1.
                Views()(1).Controls.Find("LinkLabelHelp", True)(0).GetType().GetMethod("OnLinkClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Views()(1).Controls.Find("LinkLabelHelp", True)(0), {New LinkLabelLinkClickedEventArgs(Nothing)})
                Cash.Value = True
                ' Read after Cash turns True, this result shows the view following the fact's
                ' change without being reopened.
                After = Result(Views()(1))
                ' Closing the window lets Reviewer.Go return, and only then do the asserts run.
                Views()(1).FindForm().Close()
                Return True
            End Function)
        Reviewer.Go(Nothing, Nothing)

        Assert.Equal({"<p><b>Result:</b> Sales are set.</p>", "<p><b>Result:</b> Cash runs out.</p>"}, Shown)
        ' Only the failed review shows its help link.
        Assert.Equal({False, True}, HelpLinks)
        Assert.Equal(1, Help.Count)
        Assert.Equal("<p><b>Result:</b> Cash stays positive.</p>", After)
    End Sub

    ' From the program's start: Review on a new plan shows the shipped review, failed until
    ' the plan holds actual results.
    <Fact>
    Public Sub ReviewFromItsMenuShowsThePlansReview()
        ' Passing False skips the error if the key is missing; the key is deleted before and after
        ' so each run starts alike and leaves none behind.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Shown As String = Nothing
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
            Function()
                If StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)() Is Nothing Then Return False
                Dim Item As ToolStripMenuItem = FenbetixProgramTests.MenuItem("Review")
                ' BeginInvoke queues the click on the menu's thread, so this step returns at once
                ' and the next step waits for the Review window.
                Item.Owner.BeginInvoke(New MethodInvoker(AddressOf Item.PerformClick))
                Return True
            End Function,
            Function()
                Dim Window As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "Review")
                If Window Is Nothing Then Return False
                ' The results of every view are joined with spaces; the single expected text means
                ' the new plan shows one review.
                Shown = String.Join(" ", StartupTests.AllControls(Of ReviewView)(Window).Select(Function(v) CType(v.Controls.Find("HtmlViewResult", True)(0), Renvetro.HtmlContent.HtmlView).Html))
                Window.Close()
                Return True
            End Function, AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        ' "&gt;" is the HTML-escaped ">" of the menu path in the review's failure text.
        Assert.Equal("<p><b>Result:</b> No actual results have been imported yet. Use File &gt; Import or the Dashboard's plan vs actual page.</p>", Shown)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
