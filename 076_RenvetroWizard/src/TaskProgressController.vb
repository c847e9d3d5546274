' Tracks how much of a tree of wizard steps is finished and reports it as a percentage. Assigning
' Steps detaches the previous wrappers and walks the step tree recursively. Each step that reports
' a task status other than NotApplicable gets a private Task wrapper that mirrors two flags from
' the step's property changes: Completed and Participates (enabled and navigatable). Total counts
' participating wrappers and Completed counts the participating ones that are complete. Later flag
' changes on the wrappers adjust both counters incrementally and raise PercentChanged.
Option Explicit On
Option Strict On

Imports System.ComponentModel

Public Class TaskProgressController
    Private Class Task
        Implements INotifyPropertyChanged

        Private WithEvents MyStep As IStep

        Public Sub New(ByVal [Step] As IStep)
            MyStep = [Step]
            ' Initial flags are read from the step here, and afterwards they follow only its
            ' PropertyChanged events.
            _Completed = CType(MyStep, ITaskStatus).Status = TaskStatusEnum.Complete
            _Participates = MyStep.Enabled AndAlso MyStep.Navigatable
        End Sub

        Private _Completed As Boolean
        Public Property Completed As Boolean
            Get
                Return _Completed
            End Get
            Set(ByVal value As Boolean)
                ' The event is raised only on a real change, so each transition moves the
                ' controller's counters exactly once.
                If _Completed <> value Then
                    _Completed = value
                    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Completed"))
                End If
            End Set
        End Property

        Private _Participates As Boolean
        Public Property Participates As Boolean
            Get
                Return _Participates
            End Get
            Set(ByVal value As Boolean)
                If _Participates <> value Then
                    _Participates = value
                    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Participates"))
                End If
            End Set
        End Property

        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Step property names are translated into the wrapper's two flags, and every other
        ''' property is ignored.
        ''' </summary>
        Private Sub MyStep_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles MyStep.PropertyChanged
            Select Case e.PropertyName
                Case "Enabled", "Navigatable"
                    Participates = MyStep.Enabled AndAlso MyStep.Navigatable
                Case "Status"
                    Completed = CType(MyStep, ITaskStatus).Status = TaskStatusEnum.Complete
            End Select
        End Sub
    End Class

    Public Event PercentChanged As ProgressChangedEventHandler
    Private Sub Notify()
        ' The percent is 100*Completed/Total as a Double, rounded by Convert.ToInt32 to even: 1 of
        ' 3 gives 33, 2 of 3 gives 67, and 1 of 8 (12.5) gives 12. A Total of 0 reports 0 instead
        ' of dividing by zero.
        RaiseEvent PercentChanged(Me, New ProgressChangedEventArgs(If(Total = 0, 0, Convert.ToInt32((100 * Completed) / Total)), Nothing))
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Total and Completed count only participating wrappers and are changed solely by AddSteps and
    ''' Task_PropertyChanged.
    ''' </summary>
    Public Total As Integer
    Public Completed As Integer

    Private RememberedSteps As New List(Of Task)

    Public WriteOnly Property Steps As ISteps
        Set(ByVal value As ISteps)
            ' Handlers are removed before clearing, so the old wrappers stop moving the counters.
            For Each [Step] In RememberedSteps
                RemoveHandler [Step].PropertyChanged, AddressOf Task_PropertyChanged
            Next
            RememberedSteps.Clear()
            Total = 0
            Completed = 0
            ' Assigning Nothing leaves both counters at zero and raises no PercentChanged.
            If value IsNot Nothing Then
                AddSteps(value)
                Notify()
            End If
        End Set
    End Property
    Private Sub AddSteps(ByVal Steps As ISteps)
        For Each [Step] As IStep In Steps
            ' Steps without ITaskStatus, or marked NotApplicable, are not counted, but their
            ' children are still walked below.
            If TypeOf [Step] Is ITaskStatus AndAlso CType([Step], ITaskStatus).Status <> TaskStatusEnum.NotApplicable Then
                Dim Task As New Task([Step])
                AddHandler Task.PropertyChanged, AddressOf Task_PropertyChanged
                RememberedSteps.Add(Task)
                ' Non-participating wrappers are still kept and subscribed, so they can join the
                ' counts later through a Participates change.
                If Task.Participates Then
                    Total += 1
                    If Task.Completed Then Completed += 1
                End If
            End If
            If [Step].Children IsNot Nothing AndAlso TypeOf [Step].Children Is ISteps Then
                AddSteps(CType([Step].Children, ISteps))
            End If
        Next
    End Sub
    ''' <summary>
    ''' A Completed change counts only for a participating task. A Participates change adds or
    ''' removes the task from Total, together with its completion if it has one.
    ''' </summary>
    Private Sub Task_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Dim Task As Task = CType(sender, Task)
        Select Case e.PropertyName
            Case "Completed"
                ' A non-participating task's completion is left out here, as in AddSteps, so a
                ' later switch to participating adds it exactly once.
                If Task.Participates Then
                    If Task.Completed Then
                        Completed += 1
                    Else
                        Completed -= 1
                    End If
                    Notify()
                End If
            Case "Participates"
                If Task.Participates Then
                    Total += 1
                    If Task.Completed Then
                        Completed += 1
                    End If
                Else
                    Total -= 1
                    If Task.Completed Then
                        Completed -= 1
                    End If
                End If
                Notify()
        End Select
    End Sub
End Class
