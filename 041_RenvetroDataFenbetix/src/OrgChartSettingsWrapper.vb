''' <summary>
''' Keeps a single DefaultFont setting in step with an ISettingItemCollection. The constructor loads
''' the font from the collection, or seeds the collection with the default when the key is missing.
''' Save writes the font back into its item. The FactChanged handler reloads the setting when an
''' item changes, but not while Save is writing, because _ignoreFactChanged is raised for that time.
''' </summary>
Public Class OrgChartSettingsWrapper
    Inherits DataItem

    Public Sub New(ByVal chartSettings As ISettingItemCollection) 'ctor
        Me._settings = chartSettings
        LoadSettings()
    End Sub
    ''' <summary>
    ''' factID is accepted but not consulted, so every call reloads DefaultFont whichever item
    ''' changed.
    ''' </summary>
    Private Sub LoadSettings(Optional ByVal factID As String = "")
        If Me.Settings.Contains("DefaultFont") Then
            Me.DefaultFont = CType(CType(Me.Settings("DefaultFont"), NameValueItem).Value, Renvetro.Data.Styles.StyleFont)
        Else
            Me.Settings.Add("DefaultFont", Me.DefaultFont)
        End If

    End Sub

    Public ReadOnly Property Settings() As ISettingItemCollection
        Get
            Return Me._settings
        End Get
    End Property
    Private WithEvents _settings As ISettingItemCollection
    Private WithEvents _defaultFont As Renvetro.Data.Styles.StyleFont
    Private _ignoreFactChanged As Boolean = False
    Public Property DefaultFont() As Renvetro.Data.Styles.StyleFont
        Get
            If Me._defaultFont Is Nothing Then
                Me._defaultFont = New Renvetro.Data.Styles.StyleFont("Arial", "8")
            End If
            Return Me._defaultFont
        End Get
        Set(ByVal value As Renvetro.Data.Styles.StyleFont)
            Me._defaultFont = value
            Me.OnPropertyChanged("DefaultFont")
        End Set
    End Property

    Public Overrides Sub Save()
        Try
            Me._ignoreFactChanged = True
            With Me.Settings("DefaultFont")
                .Value = Me.DefaultFont
                .Save()
            End With

        Catch
            ' Errors propagate to the caller after Finally has cleared the flag.
            Throw
        Finally
            Me._ignoreFactChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' e.Item must be an ISimpleFact, because its ID is passed on as factID. Events raised while
    ''' Save runs, or with no item, are ignored.
    ''' </summary>
    Private Sub _settings_FactChanged(ByVal sender As Object, ByVal e As Renvetro.Fact.FactChangedEventArgs) Handles _settings.FactChanged
        If Not Me._ignoreFactChanged AndAlso e.Item IsNot Nothing Then
            Me.LoadSettings(CType(e.Item, Renvetro.Fact.ISimpleFact).ID)
        End If
    End Sub
End Class
