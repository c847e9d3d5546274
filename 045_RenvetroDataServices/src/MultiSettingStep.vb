' Presents a wizard step over a group of settings and reports its progress as a task status.
' Assigning Settings keeps only the settings whose qualifier conditions evaluate to true against
' ExpertModel, so ExpertModel has to be assigned first. Each kept setting's IsModified changes are
' forwarded as a Status change, and Status is derived from those flags. Writing Status or
' validating the step rewrites and saves every flag.
Imports system.collections.objectmodel
Imports Renvetro.Wizard
Imports Renvetro.Fact
Public Class MultiSettingStep
    Inherits WizardStep
    Implements ITaskStatus
    Public Sub New()
    End Sub
    Dim ConditionCollection As Renvetro.Expert.ConditionCollection
    Private _ExpertModel As Renvetro.Expert.ExpertModel
    Public Property ExpertModel() As Renvetro.Expert.ExpertModel
        Get
            Return _ExpertModel
        End Get
        Set(ByVal value As Renvetro.Expert.ExpertModel)
            _ExpertModel = value
        End Set
    End Property
    Private _settings As System.Collections.Generic.List(Of SettingItemQualify)
    Public Property Settings() As List(Of SettingItemQualify)
        Get
            Return _settings
        End Get
        Set(ByVal value As List(Of SettingItemQualify))
            ' The assigned list is filtered in place, so the caller's own list loses the settings
            ' that do not qualify.
            _settings = value
            Dim Qfd As Qualified
            Dim ntq As New List(Of SettingItemQualify)
            For Each psb As SettingItemQualify In _settings
                ' Each setting is wrapped in a Qualified to evaluate its conditions; ExpertModel
                ' goes in before Fact because Qualified reads it when Fact is assigned.
                Qfd = New Qualified
                Qfd.ExpertModel = _ExpertModel
                Qfd.Fact = psb
                If CBool(Qfd.Value) = True Then
                    AddHandler CType(psb, DataItem).PropertyChanged, AddressOf Setting_PropertyChanged
                Else
                    ntq.Add(psb)
                End If
            Next
            ' Removal runs in a second pass because changing a List(Of T) while For Each
            ' enumerates it throws InvalidOperationException.
            For Each psb As SettingItemQualify In ntq
                _settings.Remove(psb)
            Next
        End Set
    End Property
    Private Sub Setting_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        ' Turns a setting's IsModified change into a Status notification for listeners on the
        ' step.
        If e.PropertyName = "IsModified" Then
            OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Status"))
        End If
    End Sub
    ''' <summary>
    ''' NotApplicable when no setting applies, NotStarted when none has been modified, otherwise
    ''' Complete.
    ''' </summary>
    Property Status() As TaskStatusEnum Implements ITaskStatus.Status
        Get
            Dim t As New TaskStatusEnum
            t = TaskStatusEnum.NotApplicable
            ' A missing or empty list means the step does not apply; otherwise one modified
            ' setting is enough for Complete.
            If Settings Is Nothing OrElse Settings.Count = 0 Then
                Return TaskStatusEnum.NotApplicable
            End If
            If AllUnModified() Then
                Return TaskStatusEnum.NotStarted
            Else : Return TaskStatusEnum.Complete
            End If
        End Get
        Set(ByVal value As TaskStatusEnum)
            'set all
            For Each psb As SettingItemQualify In Settings
                ' The handler is detached while the flag is written, so writing the flags does not
                ' raise a Status notification per setting; one is raised after the loop.
                RemoveHandler CType(psb, DataItem).PropertyChanged, AddressOf Setting_PropertyChanged
                ' Only Complete marks settings as modified; any other status clears the flag.
                psb.IsModified = (value = TaskStatusEnum.Complete)
                psb.SaveInternal()
                AddHandler CType(psb, DataItem).PropertyChanged, AddressOf Setting_PropertyChanged
            Next
            OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Status"))
        End Set
    End Property
#Region "Validation"
    ''' <summary>
    ''' Marks and saves every setting as modified before base validation, so a non-empty step then
    ''' reports Complete.
    ''' </summary>
    Public Overrides Sub Validate()
        For Each psb As SettingItemQualify In Settings
            psb.IsModified = True
            psb.SaveInternal()
        Next
        MyBase.Validate()
    End Sub

#End Region
    Private Function AllModified() As Boolean
        For Each p As SettingItemQualify In Settings
            If p.IsModified = False Then
                Return False
            End If
        Next
        Return True
    End Function
    Private Function AllUnModified() As Boolean
        For Each p As SettingItemQualify In Settings
            If p.IsModified = True Then
                Return False
            End If
        Next
        Return True
    End Function

#Region "ITaskStatus Members"

    Public Function ThreeState() As Boolean Implements ITaskStatus.ThreeState
        Return False
    End Function

#End Region
End Class
