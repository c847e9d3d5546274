Imports System.Linq
Imports System.Windows.Forms
Imports Renvetro.Fact
Imports Renvetro.Review
Imports Xunit

<Collection("Wizard windows")>
Public Class ReviewTests

    Private Class HelpShown
        Implements Renvetro.Events.IEventHandler(Of EventArgs)
        Public Count As Integer
        Public Sub HandleEvent(ByVal Sender As Object, ByVal e As EventArgs) Implements Renvetro.Events.IEventHandler(Of EventArgs).HandleEvent
            Count += 1
        End Sub
    End Class

    ' J23: the Review window shows each enabled review passed or failed, from its facts; a failed
    ' review offers its help, and a fact that changes while shown turns the review around.
    <Fact>
    Public Sub ReviewsAreShownPassedOrFailedFromTheirFacts()
        Dim Cash As New StaticFact(False)
        Dim Help As New HelpShown
        Dim Reviewer As New Reviewer
        Reviewer.Reviews.Add(New Renvetro.Review.Review With {.Description = "Sales", .SuccessText = "Sales are set.", .FailureText = "No sales.", .Condition = New StaticFact(True)})
        Reviewer.Reviews.Add(New Renvetro.Review.Review With {.Description = "Cash", .SuccessText = "Cash stays positive.", .FailureText = "Cash runs out.", .Condition = Cash, .Help = Help})
        Reviewer.Reviews.Add(New Renvetro.Review.Review With {.Description = "Loans", .Condition = New StaticFact(True), .EnabledCondition = New StaticFact(False)})

        Dim Shown As String() = Nothing, HelpLinks As Boolean() = Nothing, After As String = Nothing
        Dim Views = Function() Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "Review").Controls(0).Controls.OfType(Of ReviewView).ToArray()
        Dim Result = Function(View As ReviewView) CType(View.Controls.Find("HtmlViewResult", True)(0), Renvetro.HtmlContent.HtmlView).Html
        ActivatorTests.Script(
            Function()
                If Not Application.OpenForms.Cast(Of Form).Any(Function(f) f.Text = "Review") Then Return False
                Shown = Views().Select(Result).ToArray()
                HelpLinks = Views().Select(Function(v) v.Controls.Find("LinkLabelHelp", True)(0).Visible).ToArray()
                Views()(1).Controls.Find("LinkLabelHelp", True)(0).GetType().GetMethod("OnLinkClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Views()(1).Controls.Find("LinkLabelHelp", True)(0), {New LinkLabelLinkClickedEventArgs(Nothing)})
                Cash.Value = True
                After = Result(Views()(1))
                Views()(1).FindForm().Close()
                Return True
            End Function)
        Reviewer.Go(Nothing, Nothing)

        Assert.Equal({"<p><b>Result:</b> Sales are set.</p>", "<p><b>Result:</b> Cash runs out.</p>"}, Shown)
        Assert.Equal({False, True}, HelpLinks)
        Assert.Equal(1, Help.Count)
        Assert.Equal("<p><b>Result:</b> Cash stays positive.</p>", After)
    End Sub

End Class
