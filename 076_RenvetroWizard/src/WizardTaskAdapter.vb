' Wraps a tree step as an outline task row. The row mirrors the step's title, enabled state,
' indentation and visibility. It turns the step's task status, or the status rolled up from its
' children, into a checkbox state and a state image. Property changes from the wrapped step and
' from status-bearing children drive RefreshCheckedState, while checkbox edits write a status back
' to the step. Tasks are chained through ParentTask: setting Expanded on a task sets the same
' value on every ancestor, and child rows only mark themselves for a visibility refresh that
' UpdateSelection applies later. No status display appears until StateImageList or ShowCheckBox is
' set.
Imports System.ComponentModel


Public Class WizardTaskAdapter
    Inherits WizardTask
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raised for Expanded, and for PreferredSize when the text changes; child rows listen to their
    ''' parent's event through ParentTask.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The wrapped step; its PropertyChanged drives the title, enabled, visibility and status
    ''' refreshes below.
    ''' </summary>
    Public WithEvents OutlineItem As IStep
    ''' <summary>
    ''' When True, the row stays visible whether or not its parent task is expanded.
    ''' </summary>
    Public AlwaysVisible As Boolean = False
    ''' <summary>
    ''' The enclosing task; Expanded changes on it mark this row for a visibility refresh, and this
    ''' row's Expanded value is copied up to it.
    ''' </summary>
    Public WithEvents ParentTask As WizardTaskAdapter
    Private _Expanded As Boolean = False
    ''' <summary>
    ''' Set when the parent's Expanded changes and consumed by UpdateSelection, so visibility is
    ''' recomputed there rather than on every event.
    ''' </summary>
    Private ResetVisible As Boolean = False
    ''' <summary>
    ''' True only while a state image list is set and the step or one of its descendants carries a
    ''' status.
    ''' </summary>
    Private ShowImage As Boolean = False
    Private _StateImageList As ImageList
    ''' <summary>
    ''' The requested checkbox setting; the base property holds whether the box is actually shown.
    ''' </summary>
    Private _ShowCheckBox As Boolean


    ''' <summary>
    ''' Recurses through children held in an ISteps collection and returns True as soon as the step
    ''' or any descendant reports a status other than NotApplicable, so a parent with no status of
    ''' its own still qualifies through its children.
    ''' </summary>
    Private Shared Function HasTaskStatus(ReferenceItem As IStep) As Boolean

        If (TypeOf ReferenceItem Is ITaskStatus) AndAlso CType(ReferenceItem, ITaskStatus).Status <> TaskStatusEnum.NotApplicable Then
            Return True
        End If
        If TypeOf ReferenceItem.Children Is ISteps Then
            For Each Child As IStep In CType(ReferenceItem.Children, ISteps)
                If HasTaskStatus(Child) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function


    ''' <summary>
    ''' Combines the step's own status with each child's rolled-up status. NotApplicable children
    ''' are ignored. The first applicable child sets the result when the step has none, and children
    ''' that match keep it. Any mix, or any InProgress child, gives InProgress. Example: a
    ''' NotApplicable step with children NotStarted then Complete becomes NotStarted after the first
    ''' child and InProgress after the second.
    ''' </summary>
    Private Shared Function GetTaskStatus(ReferenceItem As IStep) As TaskStatusEnum
        Dim Status As TaskStatusEnum = TaskStatusEnum.NotApplicable

        If TypeOf ReferenceItem Is ITaskStatus Then
            Status = CType(ReferenceItem, ITaskStatus).Status
        End If

        If TypeOf ReferenceItem.Children Is ISteps Then
            For Each Child As IStep In CType(ReferenceItem.Children, ISteps)
                Dim ChildStatus As TaskStatusEnum = GetTaskStatus(Child)
                If ChildStatus <> TaskStatusEnum.NotApplicable Then
                    If ChildStatus = TaskStatusEnum.NotStarted Then
                        If Status = TaskStatusEnum.NotStarted OrElse Status = TaskStatusEnum.NotApplicable Then
                            Status = TaskStatusEnum.NotStarted
                        Else
                            Status = TaskStatusEnum.InProgress
                        End If
                    ElseIf ChildStatus = TaskStatusEnum.Complete Then
                        If Status = TaskStatusEnum.Complete OrElse Status = TaskStatusEnum.NotApplicable Then
                            Status = TaskStatusEnum.Complete
                        Else
                            Status = TaskStatusEnum.InProgress
                        End If
                    Else
                        Status = TaskStatusEnum.InProgress
                    End If
                End If
            Next
        End If
        Return Status
    End Function

    ''' <summary>
    ''' Only direct children with an applicable status are subscribed; deeper descendants are not
    ''' hooked here.
    ''' </summary>
    Private Sub AddStatusNotificationHandlers(ReferenceItem As IStep)
        If TypeOf ReferenceItem.Children Is ISteps Then
            For Each Child As IStep In CType(ReferenceItem.Children, ISteps)
                If (TypeOf Child Is ITaskStatus) AndAlso CType(Child, ITaskStatus).Status <> TaskStatusEnum.NotApplicable Then
                    AddHandler Child.PropertyChanged, AddressOf Descendant_PropertyChanged
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Copies the step's title, enabled state and key into the row, and reads ThreeState from the
    ''' step when it carries a status.
    ''' </summary>
    Public Sub New(OutlineItem As IStep)
        Me.OutlineItem = OutlineItem
        If TypeOf OutlineItem Is ITaskStatus Then
            Me.CheckBox.ThreeState = CType(OutlineItem, ITaskStatus).ThreeState()
        End If

        ' A step without its own status can still display a rolled-up checkbox, but the user
        ' cannot change it.
        Me.CheckBox.Enabled = TypeOf OutlineItem Is ITaskStatus
        AddStatusNotificationHandlers(OutlineItem)

        Me.Text = OutlineItem.Title
        Me.Selected = False
        Me.Enabled = OutlineItem.Enabled
        ' Level 1 maps to indent 0, and level 2 maps to indent 1.
        Me.Indent = OutlineItem.Level - 1
        Me.Name = OutlineItem.Key
    End Sub

    ''' <summary>
    ''' Applies a pending visibility refresh flagged by a parent Expanded change; the flag is
    ''' cleared, so repeated calls do nothing until the parent changes again.
    ''' </summary>
    Friend Sub UpdateSelection(sender As Object, e As EventArgs)
        If ResetVisible Then
            RefreshVisible()
            ResetVisible = False
        End If
    End Sub

    Public Property Expanded As Boolean
        Get
            Return _Expanded
        End Get
        Set(value As Boolean)
            _Expanded = value
            ' The same value is pushed up the ParentTask chain, so expanding a task expands all
            ' its ancestors and collapsing it collapses them; each level raises its own Expanded
            ' notification.
            If Not ParentTask Is Nothing Then
                ParentTask.Expanded = value
            End If
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Expanded"))
        End Set
    End Property

    Public Overrides Property Selected As Boolean
        Get
            Return MyBase.Selected
        End Get
        Set(value As Boolean)
            MyBase.Selected = value
            ' Selecting a row expands it and its ancestors, and deselecting collapses them.
            Me.Expanded = value
        End Set
    End Property

    Private Sub OutlineItem_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles OutlineItem.PropertyChanged
        ' Title updates the row text, Enabled and Navigatable recompute visibility, and Status
        ' refreshes the checkbox and image.
        Select Case e.PropertyName
            Case "Title"
                Me.Text = OutlineItem.Title
            Case "Enabled"
                Me.Enabled = OutlineItem.Enabled
                RefreshVisible()
            Case "Navigatable"
                RefreshVisible()
            Case "Status"
                RefreshCheckedState()
        End Select
    End Sub

    ''' <summary>
    ''' Attached to status-bearing children and also bound to the wrapped step, so a Status change
    ''' from either recomputes the rolled-up display.
    ''' </summary>
    Private Sub Descendant_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles OutlineItem.PropertyChanged
        Select Case e.PropertyName
            Case "Status"
                RefreshCheckedState()
        End Select
    End Sub

    Private Sub RefreshCheckedState()
        If MyBase.ShowCheckBox Then
            ' The checkbox handler is detached while the state is set from the rolled-up status,
            ' so this programmatic change is not written back to the step as a user edit.
            RemoveHandler Me.CheckBox.CheckStateChanged, AddressOf CheckChanged
            ' A NotApplicable result matches no case and leaves the current check state as it is.
            Select Case GetTaskStatus(OutlineItem)
                Case TaskStatusEnum.Complete
                    Me.CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
                Case TaskStatusEnum.InProgress
                    Me.CheckBox.CheckState = System.Windows.Forms.CheckState.Indeterminate
                Case TaskStatusEnum.NotStarted
                    Me.CheckBox.CheckState = System.Windows.Forms.CheckState.Unchecked
            End Select
            AddHandler Me.CheckBox.CheckStateChanged, AddressOf CheckChanged
        End If

        If Me.ShowImage Then
            ' The image index is the status value plus one: NotApplicable -1 gives 0, NotStarted
            ' 1, InProgress 2 and Complete 3, so the list must hold at least four images.
            Me.Image = _StateImageList.Images(Convert.ToInt32(GetTaskStatus(OutlineItem)) + 1)
        End If
    End Sub

    Private Sub ParentTask_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles ParentTask.PropertyChanged
        Select Case e.PropertyName
            Case "Expanded"
                ' Only records that visibility must be recomputed; UpdateSelection performs the
                ' recomputation later.
                ResetVisible = True
        End Select
    End Sub

    Friend Sub RefreshVisible()
        Me.Visible = IsVisible()
    End Sub

    ''' <summary>
    ''' The row is visible only when it is enabled and navigatable, and then only if AlwaysVisible
    ''' is set or the parent task is expanded; otherwise the function falls through and returns the
    ''' default False.
    ''' </summary>
    Private Function IsVisible() As Boolean
        If Me.Enabled AndAlso OutlineItem.Navigatable Then
            If AlwaysVisible Then
                Return True
            Else
                Return ParentTask.Expanded
            End If
        End If
    End Function

    Public Property StateImageList As System.Windows.Forms.ImageList
        Get
            Return _StateImageList
        End Get
        Set(value As System.Windows.Forms.ImageList)
            _StateImageList = value
            ' The image shows only when a list is present and a status exists somewhere in the
            ' step's subtree; the refresh runs only when that outcome flips.
            Dim showNewImage As Boolean = (_StateImageList IsNot Nothing) AndAlso HasTaskStatus(Me.OutlineItem)
            If showNewImage <> Me.ShowImage Then
                Me.ShowImage = showNewImage
                RefreshCheckedState()
            End If
        End Set
    End Property
    Public Overrides Property ShowCheckBox As Boolean
        Get
            Return _ShowCheckBox
        End Get
        Set(value As Boolean)
            _ShowCheckBox = value
            ' The box is actually shown only when requested and a status exists in the step's
            ' subtree; the refresh runs only when the effective value changes.
            Dim showNewCheckBox As Boolean = _ShowCheckBox AndAlso HasTaskStatus(Me.OutlineItem)
            If MyBase.ShowCheckBox <> showNewCheckBox Then
                MyBase.ShowCheckBox = showNewCheckBox
                RefreshCheckedState()
            End If
        End Set
    End Property

    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            MyBase.Text = value
            ' Raises PreferredSize rather than Text, telling listeners the row's size may need
            ' recalculating.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("PreferredSize"))
        End Set
    End Property

    ''' <summary>
    ''' Maps the user's checkbox state onto the step's status: Unchecked to NotStarted,
    ''' Indeterminate to InProgress and Checked to Complete; a step without its own status is left
    ''' untouched.
    ''' </summary>
    Private Sub CheckChanged(sender As Object, e As EventArgs) Handles CheckBox.CheckStateChanged
        If TypeOf OutlineItem Is ITaskStatus Then
            With CType(OutlineItem, ITaskStatus)
                Select Case CheckBox.CheckState
                    Case CheckState.Unchecked
                        .Status = TaskStatusEnum.NotStarted
                    Case CheckState.Indeterminate
                        .Status = TaskStatusEnum.InProgress
                    Case CheckState.Checked
                        .Status = TaskStatusEnum.Complete
                End Select
            End With
        End If

    End Sub

End Class
