' Turns one setting fact from the expert model into a wizard step. Its key and view come from the
' setting's long ID, and its enabled state follows the setting's qualification until the user has
' modified it.
Imports Renvetro.Expert
Imports Renvetro.Wizard
Imports Renvetro.Xamlish
Imports Renvetro.Fact
Public Class SettingStep
    Inherits WizardStep

    Public ExpertModel As ExpertModel
    Private _SettingId As String
    Public Overridable Property SettingId As String
        Get
            Return _SettingId
        End Get
        Set(ByVal value As String)
            ' ExpertModel must be assigned before SettingId, because the ID is resolved through
            ' its fact groups. The refresh handler is added before the Setting setter runs.
            Dim Setting As SettingItemQualify = ExpertModel.FactGroups.GetFact(value)
            DirectCast(Setting, DataItem).AddHandlerForRefresh()
            Me.Setting = Setting
        End Set
    End Property

    Private _Setting As SettingItemQualify
    Public Property Setting() As SettingItemQualify
        Get
            Return _Setting
        End Get
        Set(ByVal value As SettingItemQualify)
            _Setting = value

            'Set settingID to Longid in case non longid string was passed in
            _SettingId = DirectCast(_Setting, DataItem).LongID
            Key = _SettingId
            View = "SettingViews:" + _SettingId

            ' An unmodified setting stays navigable, and a binding makes Enabled track the
            ' Qualified wrapper's Value. Once the setting is modified, the step is simply
            ' disabled.
            Navigatable = Not Setting.IsModified
            If Navigatable Then
                Dim Qualify As New Renvetro.Data.Services.Qualified
                Qualify.ExpertModel = ExpertModel
                Qualify.Fact = _Setting
                Dim b As New Binding
                b.NotifyOnTargetUpdated = False
                b.Path = "Value"
                b.Source = Qualify
                b.TargetObject = Me
                b.TargetMember = ReflectionHelper.GetMemberInfo(Me, "Enabled")
                b.Bind()
            Else
                Enabled = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Marks the setting modified and saves it only the first time the step validates, before the
    ''' base validation runs.
    ''' </summary>
    Public Overrides Sub Validate()
        With Setting
            If Not .IsModified Then
                .IsModified = True
                .SaveInternal()
            End If
        End With
        MyBase.Validate()
    End Sub
End Class
