Imports System.Windows.Forms
Imports Renvetro.Wizard
Imports Renvetro.Wizard.Chooser
Imports Xunit

Public Class WizardControllerTests

    ''' <summary>
    ''' The key and the title are the same, so a step can be found by the name it shows.
    ''' </summary>
    Private Shared Function NewStep(ByVal Title As String) As WizardStepView
        Return New WizardStepView With {.Key = Title, .Title = Title}
    End Function

    ''' <summary>
    ''' Every Close the controller raises adds one entry to Closed, so a test can count the closes.
    ''' </summary>
    Private Shared Function NewController(ByVal Steps As IWizardSteps, ByVal Closed As List(Of String), Optional ByVal View As WizardView = Nothing) As WizardController
        Dim Controller As New WizardController With {.WizardView = If(View, New WizardView), .Navigator = New WizardNavigator}
        AddHandler Controller.Close, Sub(s, e) Closed.Add("closed")
        Controller.Steps = Steps
        Return Controller
    End Function

    <Fact>
    Public Sub WizardMovesForwardBackAndCloses()
        Dim Steps As New WizardSteps
        Dim First = NewStep("First"), Second = NewStep("Second"), Third = NewStep("Third")
        Steps.Add(First) : Steps.Add(Second) : Steps.Add(Third)
        Dim Refuse As Boolean = True
        ' The handler reads Refuse each time it runs, so setting Refuse to False below lets Second
        ' advance.
        AddHandler Second.Advancing, Sub(s, e) e.Cancel = Refuse
        Dim Closed As New List(Of String)
        Dim View As New WizardView
        Dim Controller = NewController(Steps, Closed, View)

        ' The first GoNext, made before any step is shown, shows First.
        Assert.True(Controller.GoNext())
        Assert.Same(First, Controller.CurrentStep)
        ' The step shown becomes a child control of the wizard view.
        Assert.True(View.Controls.Contains(First))
        Assert.True(Controller.GoNext())
        ' A step whose Advancing is cancelled keeps the wizard where it is.
        Assert.False(Controller.GoNext())
        Assert.Same(Second, Controller.CurrentStep)
        Assert.True(Controller.GoBack())
        Assert.Same(First, Controller.CurrentStep)
        ' A step left by Back is taken out of the view.
        Assert.False(View.Controls.Contains(Second))
        ' Back from the first step fails and leaves First shown.
        Assert.False(Controller.GoBack())

        Refuse = False
        ' The two moves go First to Second, then Second to Third.
        Controller.GoNext() : Controller.GoNext()
        Assert.Same(Third, Controller.CurrentStep)
        Assert.Empty(Closed)
        ' Next on the last step returns False but raises Close exactly once.
        Assert.False(Controller.GoNext())
        Assert.Single(Closed)
    End Sub

    ''' <summary>
    ''' Counts how many times Init runs on this step.
    ''' </summary>
    Private Class CountingStep
        Inherits WizardStepView
        Public Inits As Integer
        Public Overrides Sub Init()
            Inits += 1
        End Sub
    End Class

    ' A step left by Back is destroyed, so showing it again by Next runs its Init again.
    <Fact>
    Public Sub StepLeftByBackIsInitialisedAgain()
        Dim Steps As New WizardSteps
        Dim Second As New CountingStep With {.Key = "Second", .Title = "Second"}
        Steps.Add(NewStep("First")) : Steps.Add(Second)
        Dim Controller = NewController(Steps, New List(Of String))

        ' Second's Init runs once on the second GoNext. Back then destroys the step, so the GoNext
        ' below runs Init a second time.
        Controller.GoNext() : Controller.GoNext() : Controller.GoBack()
        Assert.True(Controller.GoNext())
        Assert.Equal(2, Second.Inits)
    End Sub

    ' With no step that counts, progress is reported as nothing done.
    <Fact>
    Public Sub ProgressWithNoCountedStepIsZero()
        ' Starting at -1 shows whether PercentChanged was raised at all, since 0 is the value
        ' expected.
        Dim Percent As Integer = -1
        Dim Progress As New TaskProgressController
        AddHandler Progress.PercentChanged, Sub(s, e) Percent = e.ProgressPercentage
        ' Assigning an empty step list raises PercentChanged with 0.
        Progress.Steps = New WizardSteps
        Assert.Equal(0, Percent)
    End Sub

    <Fact>
    Public Sub ChooserGoesOnWithTheChosenSteps()
        Dim Choices As New Dictionary(Of String, WizardChoice)
        For Each Key In {"A", "B"}
            Dim Steps As New SimpleWizardSteps
            Steps.Add(NewStep(Key & "1"))
            Choices(Key) = New WizardChoice With {.Key = Key, .WizardSteps = Steps}
        Next
        ' The chooser step shows a plain Panel as its view.
        Dim Chooser As New ChooserStep With {.Title = "Choose", .View = New Panel}
        Dim Closed As New List(Of String)
        ' WizardChooser supplies the chooser step first, and after it the steps of whatever choice
        ' is made.
        Dim Controller = NewController(New WizardChooser(Chooser), Closed)

        Assert.True(Controller.GoNext())
        Assert.Same(Chooser, Controller.CurrentStep)
        ' Nothing chosen yet: the wizard stays on the chooser.
        Assert.False(Controller.GoNext())
        ' Once a choice is made, Next goes on into that choice's steps.
        Chooser.Choice = Choices("A")
        Assert.True(Controller.GoNext())
        Assert.Equal("A1", Controller.CurrentStep.Key)
        ' Back from A1 returns to the chooser, where a different choice can then be made.
        Assert.True(Controller.GoBack())
        Chooser.Choice = Choices("B")
        Assert.True(Controller.GoNext())
        Assert.Equal("B1", Controller.CurrentStep.Key)
        ' B1 is the only step of B, so Next closes the wizard.
        Assert.False(Controller.GoNext())
        Assert.Single(Closed)
    End Sub

    ''' <summary>
    ''' A step with no members that only carries the ILinger marker.
    ''' </summary>
    Private Class LingeringStep
        Inherits WizardStepView
        Implements ILinger
    End Class

    ' A lingering view outlives the panel that shows it.
    <Fact>
    Public Sub LingeringViewOutlivesItsPanel()
        Dim View As New WizardView
        Dim Lingering As New LingeringStep
        ' The lingering step is shown in the view, and then the view is disposed around it.
        View.ShowStep(New Renvetro.Views.NavigationEventArgs("Lingering", Lingering, "Lingering"))
        View.Dispose()
        Assert.False(Lingering.IsDisposed)
    End Sub

End Class
