' Runs a wizard over an IWizardSteps collection, showing one step at a time in an IWizardView and
' keeping every registered outline's selection in step with it. Next and back requests come from
' the Navigator, or from a shown step that is itself a navigator. They go first to the view's own
' GoNext/GoBack, and the controller changes step only when the view declines. Each public
' navigation entry point and the outline selection handler hold the shared Navigating flag while
' they run, so re-entrant requests are refused or ignored. Within this class, ShowInWizardView is
' where steps are hidden, initialized once, shown and wired to the navigator handlers, and where
' CurrentStep changes.
Imports Renvetro.Views

Public Class WizardController

    ''' <summary>
    ''' Both must be assigned before any step is shown, because ShowInWizardView uses them without
    ''' null checks.
    ''' </summary>
    Public WithEvents WizardView As IWizardView
    Public WithEvents Navigator As IWizardNavigator

    ''' <summary>
    ''' The step now shown, or Nothing before the first step and after Steps is reassigned.
    ''' </summary>
    Public CurrentStep As IWizardStep


    Event Close(ByVal sender As Object, ByVal e As System.EventArgs)
    Event Navigated(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs)

#Region " Wizard Outlines "

    ''' <summary>
    ''' Duplicates are not checked, so adding an outline twice lists it twice and hooks its ShowItem
    ''' twice. Add outlines before setting Steps, since only outlines already listed receive
    ''' OutlineItems.
    ''' </summary>
    Public Sub AddOutline(ByVal WizardOutline As IWizardOutline)
        WizardOutlines.Add(WizardOutline)
        AddHandler WizardOutline.ShowItem, AddressOf WizardOutline_ShowItem
    End Sub

    Public Sub RemoveOutline(ByVal WizardOutline As IWizardOutline)
        RemoveHandler WizardOutline.ShowItem, AddressOf WizardOutline_ShowItem
        WizardOutlines.Remove(WizardOutline)
    End Sub

#Region " Wizard outline selected step "

    ''' <summary>
    ''' Set for the duration of each outline selection, GoFirst, Navigate, GoBack and GoNext, and
    ''' reset in Finally blocks. Nested requests, such as an outline's SelectItem raising ShowItem
    ''' back, then return early.
    ''' </summary>
    Public Navigating As Boolean = False
    ''' <summary>
    ''' Handles a user choosing a step in an outline. If the chosen step has no View, the first
    ''' later step that has one is shown instead. Cancel reports that hiding the current step
    ''' failed. The other outlines are then told to select the chosen step rather than the one
    ''' actually shown.
    ''' </summary>
    Private Sub WizardOutline_ShowItem(ByVal sender As Object, ByVal e As WizardOutlineShowItemEventArgs)

        'If ignore events is set then we have triggerd this event from our own code
        If Navigating Then Exit Sub

        Navigating = True
        Try

            'HEALTH WARNING. Can't be bothered with selection stuff on crapy outline stuff. Just show
            'the next item intialized anyway, only then do we optionally set it in the outline tree.
            Dim NewStep As IWizardStep = GetNextStep(e.WizardStep, True)
            'We call showStep with the next step to show to allow cancellations.
            e.Cancel = Not ShowInWizardView(NewStep)


            If Not e.Cancel Then

                'Inform other outlines.
                Dim Outline As IWizardOutline
                For Each Outline In WizardOutlines
                    ' The sender already shows the choice. Any ShowItem raised by the other
                    ' outlines is ignored because Navigating is set.
                    If Outline IsNot sender Then Outline.SelectItem(e.WizardStep)
                Next

            End If

        Finally
            Navigating = False
        End Try

    End Sub

#End Region

#End Region

    Private _Steps As IWizardSteps

    ''' <summary>
    ''' The setter pushes the new collection to each outline, clears their selections and calls
    ''' ShowInWizardView(Nothing), which predisposes the view and sets CurrentStep to Nothing. The
    ''' next GoNext or GoFirst therefore starts from no current step. ShownSteps is not cleared, so
    ''' step instances shown before keep their Init status.
    ''' </summary>
    Public Property Steps() As IWizardSteps
        Get
            Return _Steps
        End Get
        Set(ByVal Value As IWizardSteps)
            Dim Outline As IWizardOutline
            For Each Outline In WizardOutlines
                If Outline IsNot Nothing Then Outline.OutlineItems = Value
            Next
            _Steps = Value

            'Clear any visual current selection in outlines
            UnselectInWizardOutline()

            'Clear and hide what we are showing.
            ShowInWizardView(Nothing, Nothing)
        End Set
    End Property

#Region "Previous/Next"

    Public Function NextStepExists(ByVal RelativeStep As IWizardStep, Optional ByVal NavigatableOnly As Boolean = False) As Boolean
        Return _Steps.NextStepExists(RelativeStep, NavigatableOnly)
    End Function

    ''' <summary>
    ''' Starts at RelativeStep itself when IncludeCurrentStep is set, otherwise at its successor,
    ''' and skips steps whose View is Nothing. For steps A, B (no view) and C, GetNextStep(A)
    ''' returns C, and GetNextStep(B, True) also returns C. Returns Nothing when the collection runs
    ''' out or throws StepNotFoundException. With IncludeCurrentStep and a Nothing RelativeStep, it
    ''' returns Nothing without consulting the collection.
    ''' </summary>
    Public Function GetNextStep(ByVal RelativeStep As IWizardStep, Optional ByVal IncludeCurrentStep As Boolean = False, Optional ByVal NavigatableOnly As Boolean = False) As IWizardStep
        Dim NextStep As IWizardStep
        Try

            If IncludeCurrentStep Then
                NextStep = RelativeStep
            Else
                NextStep = _Steps.GetNextStep(RelativeStep, NavigatableOnly)
            End If
            Do While NextStep IsNot Nothing AndAlso NextStep.View Is Nothing
                NextStep = _Steps.GetNextStep(NextStep, NavigatableOnly)
            Loop

            GetNextStep = NextStep

        Catch ex As StepNotFoundException
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Also attached to any shown step that implements IWizardNavigator, so such a step can drive
    ''' next and back.
    ''' </summary>
    Public Sub Navigator_OnNext(ByVal sender As Object, ByVal e As System.EventArgs) Handles Navigator.OnNext
        GoNext()
    End Sub

    Public Sub Navigator_OnBack(ByVal sender As Object, ByVal e As System.EventArgs) Handles Navigator.OnBack
        GoBack()
    End Sub

    Public Function PreviousStepExists(ByVal RelativeStep As IWizardStep, Optional ByVal NavigatableOnly As Boolean = False) As Boolean
        Return _Steps.PreviousStepExists(RelativeStep, NavigatableOnly)
    End Function

    ''' <summary>
    ''' Mirror of GetNextStep going backwards. For steps A, B (no view) and C, GetPreviousStep(C)
    ''' skips B and returns A.
    ''' </summary>
    Public Function GetPreviousStep(ByVal RelativeStep As IWizardStep, Optional ByVal IncludeCurrentStep As Boolean = False, Optional ByVal NavigatableOnly As Boolean = False) As IWizardStep
        Dim PreviousStep As IWizardStep
        Try

            If IncludeCurrentStep Then
                PreviousStep = RelativeStep
            Else
                PreviousStep = _Steps.GetPreviousStep(RelativeStep, NavigatableOnly)
            End If
            Do While PreviousStep IsNot Nothing AndAlso PreviousStep.View Is Nothing
                PreviousStep = _Steps.GetPreviousStep(PreviousStep, NavigatableOnly)
            Loop

            GetPreviousStep = PreviousStep

        Catch ex As StepNotFoundException
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Steps whose Init has already run. Init runs only on a step's first showing, and MoveBack
    ''' removes the step it leaves so Init runs again on its return.
    ''' </summary>
    Private ShownSteps As New List(Of IWizardStep)

    ''' <summary>
    ''' Runs only under GoNext's guard. A ValidateException from the current step blocks the move.
    ''' Moving past the last navigable step with a view raises Close and returns False.
    ''' </summary>
    Private Function MoveNext() As Boolean
        If CurrentStep IsNot Nothing Then
            Try
                CurrentStep.Validate()
            Catch ex As ValidateException
                Return False
            End Try
        End If
        ' NavigatableOnly is True, so steps the collection treats as not navigable are skipped as
        ' well as those without a view.
        Dim NewStep As IWizardStep = GetNextStep(CurrentStep, False, True)

        'End of the line then tear everything down!
        If NewStep Is Nothing Then
            RaiseEvent Close(Me, EventArgs.Empty)
            Return False
        Else
            Return ShowStep(NewStep)
        End If

    End Function

    ''' <summary>
    ''' Like MoveNext, but with its own Navigating guard, and it starts from the beginning by
    ''' passing Nothing as the relative step. The current step must still validate first.
    ''' </summary>
    Public Function GoFirst() As Boolean

        If Navigating Then Return False
        Navigating = True
        Try
            If CurrentStep IsNot Nothing Then
                Try
                    CurrentStep.Validate()
                Catch ex As ValidateException
                    Return False
                End Try
            End If

            Dim NewStep As IWizardStep = GetNextStep(Nothing, False, True)
            If NewStep Is Nothing Then
                RaiseEvent Close(Me, EventArgs.Empty)
                Return False
            Else
                Return ShowStep(NewStep)
            End If

        Finally
            Navigating = False
        End Try
    End Function

    ''' <summary>
    ''' Hides the current step first, and a HideException cancels the move. ShowInWizardView then
    ''' calls Hide on the same step a second time. Unlike MoveNext, finding no previous step returns
    ''' False without raising Close.
    ''' </summary>
    Private Function MoveBack() As Boolean
        If CurrentStep IsNot Nothing Then
            Try
                CurrentStep.Hide()
            Catch ex As HideException
                Return False
            End Try
        End If

        Dim OldStep As IWizardStep = CurrentStep
        Dim NewStep As IWizardStep = GetPreviousStep(CurrentStep, False, True)
        If NewStep Is Nothing Then
            Return False
        Else
            If ShowStep(NewStep) Then
                If OldStep IsNot Nothing Then
                    ' Only after NewStep shows successfully: the step being left leaves ShownSteps,
                    ' so its next showing runs Init again, and its page and step are removed and
                    ' destroyed.
                    ShownSteps.Remove(OldStep)
                    WizardView.RemoveStep(OldStep.Key)
                    OldStep.Destroy()
                End If
                Return True
            Else
                Return False
            End If

        End If

    End Function

#End Region

#Region " Show in wizard view "

    Private Function ShowInWizardView(ByVal Key As String) As Boolean
        Return ShowInWizardView(_Steps.GetStep(Key))
    End Function
    ''' <summary>
    ''' A HideException from the current step returns False with nothing changed. Otherwise, for a
    ''' new step, it sets AtStart/AtEnd from navigable-only existence checks, shows the step in the
    ''' view, runs Init on first showing, then Show, and hooks the step's navigator events. Passing
    ''' Nothing predisposes the view instead. Either way CurrentStep becomes NewStep.
    ''' </summary>
    Private Function ShowInWizardView(ByVal NewStep As IWizardStep, Optional ByVal NavigationInfo As NavigationEventArgs = Nothing) As Boolean

        If CurrentStep IsNot Nothing Then
            Try
                CurrentStep.Hide()
            Catch ex As HideException
                Return False
            End Try

            ' Unhooking the step being left stops it driving this controller while hidden.
            ' Otherwise, re-showing it would add its handlers again and one click would move
            ' several times.
            If TypeOf CurrentStep Is IWizardNavigator Then
                Dim StepNavigator As IWizardNavigator = CType(CurrentStep, IWizardNavigator)
                RemoveHandler StepNavigator.OnNext, AddressOf Navigator_OnNext
                RemoveHandler StepNavigator.OnBack, AddressOf Navigator_OnBack
                StepNavigator = Nothing
            End If

        End If

        'End of the line then tear everything down!
        If NewStep IsNot Nothing Then
            Navigator.AtStart = Not PreviousStepExists(NewStep, True)
            Navigator.AtEnd = Not NextStepExists(NewStep, True)
            With NewStep
                Dim DoneNavigatingEvent As Boolean
                ' Caller-supplied args come from Navigate, which already has them, so Navigated is
                ' raised only for args built here. Existing args get this step's View and Title
                ' because the shown step may follow the requested key.
                If NavigationInfo Is Nothing Then
                    DoneNavigatingEvent = False
                    NavigationInfo = New NavigationEventArgs(.Key, .View, .Title)
                Else
                    DoneNavigatingEvent = True
                    NavigationInfo.View = NewStep.View
                    NavigationInfo.Title = NewStep.Title
                End If

                WizardView.ShowStep(NavigationInfo)

                If Not ShownSteps.Contains(NewStep) Then
                    .Init()
                    ShownSteps.Add(NewStep)
                End If

                .Show()

                If TypeOf NewStep Is IWizardNavigator Then
                    Dim StepNavigator As IWizardNavigator = CType(NewStep, IWizardNavigator)
                    AddHandler StepNavigator.OnNext, AddressOf Navigator_OnNext
                    AddHandler StepNavigator.OnBack, AddressOf Navigator_OnBack
                    StepNavigator = Nothing
                End If

                If Not DoneNavigatingEvent Then RaiseEvent Navigated(Me, NavigationInfo)

            End With
        Else
            WizardView.Predispose()
        End If
        CurrentStep = NewStep

        Return True

    End Function

    ''' <summary>
    ''' Reached only through ShowStep, so outlines follow the view only after a successful show.
    ''' </summary>
    Private Sub ShowInWizardOutline(ByVal Item As IWizardStep)
        Dim Outline As IWizardOutline
        For Each Outline In WizardOutlines
            Outline.SelectItem(Item)
        Next
    End Sub
    Private Sub UnselectInWizardOutline()
        Dim Outline As IWizardOutline
        For Each Outline In WizardOutlines
            Outline.UnSelectItem()
        Next
    End Sub

    Private Function ShowStep(ByVal NewStep As IWizardStep, Optional ByVal NavigationInfo As NavigationEventArgs = Nothing) As Boolean

        Dim Success As Boolean = ShowInWizardView(NewStep, NavigationInfo)
        If Success Then
            ShowInWizardOutline(NewStep)
        End If
        Return Success

    End Function


#End Region

    ''' <summary>
    ''' Jumps to a step by key without validating the current step. An unknown key throws
    ''' StepNotFoundException, and a disabled IStep throws StepNotEnabledException, each after
    ''' outline selections are cleared. If a navigation is already running it exits with the default
    ''' False. The caller's args are reused, so Navigated is not raised.
    ''' </summary>
    Public Function Navigate(ByVal NavigationInfo As NavigationEventArgs) As Boolean
        If Navigating Then Exit Function

        Navigating = True
        Try

            Dim NewStep As IWizardStep = _Steps.GetStep(NavigationInfo.Key)
            'If new step is nothing then exit without doing anything.
            If NewStep Is Nothing Then UnselectInWizardOutline() : Throw New StepNotFoundException
            'If step is not enabled then exit without doing anything.
            If TypeOf NewStep Is IStep AndAlso Not CType(NewStep, IStep).Enabled Then UnselectInWizardOutline() : Throw New StepNotEnabledException

            'Get the actual last step item (matching or not) and show the next item.
            Return ShowStep(GetNextStep(NewStep, True), NavigationInfo)

        Finally
            Navigating = False
        End Try

    End Function

    ''' <summary>
    ''' Unlike the overload taking NavigationEventArgs, an unknown key returns False instead of
    ''' throwing, Enabled is not checked, and Navigated is raised with freshly built args.
    ''' </summary>
    Public Function Navigate(ByVal Key As String) As Boolean
        If Navigating Then Return False
        Navigating = True

        Try

            Dim NewStep As IWizardStep = _Steps.GetStep(Key)
            'If new step is nothing then exit without doing anything.
            If NewStep Is Nothing Then UnselectInWizardOutline() : Return False
            'Get the actual last step item (matching or not) and show the next item.
            Return ShowStep(GetNextStep(NewStep, True))

        Finally
            Navigating = False
        End Try

    End Function

    ''' <summary>
    ''' The view gets the first chance, for example to move within the step's own pages. MoveBack
    ''' runs only when WizardView.GoBack returns False, and a handled view returns True.
    ''' </summary>
    Public Function GoBack() As Boolean
        If Navigating Then Return False
        Navigating = True

        Try
            If Not WizardView.GoBack Then
                Return MoveBack()
            End If
            Return True
        Finally
            Navigating = False
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as GoBack. WizardForm calls it once with no current step to show the first
    ''' step, in which case MoveNext skips validation.
    ''' </summary>
    Public Function GoNext() As Boolean


        If Navigating Then Return False
        Navigating = True

        Try

            If Not WizardView.GoNext() Then
                Return MoveNext()
            Else
                Return True
            End If

        Finally
            Navigating = False
        End Try

    End Function

    ''' <summary>
    ''' Each entry has its ShowItem hooked to WizardOutline_ShowItem by AddOutline.
    ''' </summary>
    Private WizardOutlines As New List(Of IWizardOutline)


End Class
