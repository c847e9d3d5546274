''' <summary>
''' Keeps six chart settings (four fonts, a color set and a 3D flag) in step between typed
''' properties and an ISettingItemCollection of name/value items. The constructor first deletes
''' legacy lowercase keys. LoadSettings then copies each stored value into its property, or seeds
''' the collection with the property's default when the key is absent. Save writes every property
''' back into its item and saves that item, with _ignoreFactChanged raised for the duration. The
''' color set is stored as its enum member name and parsed back on load, while fonts and the Boolean
''' are stored as the values themselves.
''' </summary>
Public Class ChartSettingsWrapper
    Inherits DataItem
    Public Sub New(ByVal chartSettings As ISettingItemCollection) 'ctor
        MyBase.new()
        Me._settings = chartSettings
        ' Legacy keys are removed before LoadSettings runs, so the current keys are read or added
        ' into a collection that no longer holds the old ones.
        ProcessOldSettings()
        LoadSettings()
    End Sub
    ''' <summary>
    ''' An empty factID reloads all six settings, and a key such as "Use3D" reloads only that one.
    ''' Any other string matches no block and leaves everything unchanged.
    ''' </summary>
    Private Sub LoadSettings(Optional ByVal factID As String = "")

        If factID = "" Or factID = "TitleFont" Then
            If Me.Settings.Contains("TitleFont") Then
                ' Assigning through the property setter raises OnPropertyChanged for each value
                ' loaded from the collection.
                Me.TitleFont = CType(CType(Me.Settings("TitleFont"), NameValueItem).Value, Renvetro.Data.Styles.StyleFont)
            Else
                ' When the key is missing, the getter has already built the Arial 12 default, so
                ' that default is what gets seeded into the collection.
                Me.Settings.Add("TitleFont", Me.TitleFont)
            End If
        End If

        If factID = "" Or factID = "LegendFont" Then
            If Me.Settings.Contains("LegendFont") Then
                Me.LegendFont = CType(CType(Me.Settings("LegendFont"), NameValueItem).Value, Renvetro.Data.Styles.StyleFont)
            Else
                Me.Settings.Add("LegendFont", Me.LegendFont)
            End If
        End If

        If factID = "" Or factID = "XLabelsFont" Then
            If Me.Settings.Contains("XLabelsFont") Then
                Me.XLabelsFont = CType(CType(Me.Settings("XLabelsFont"), NameValueItem).Value, Renvetro.Data.Styles.StyleFont)
            Else
                Me.Settings.Add("XLabelsFont", Me.XLabelsFont)
            End If
        End If

        If factID = "" Or factID = "YLabelsFont" Then
            If Me.Settings.Contains("YLabelsFont") Then
                Me.YLabelsFont = CType(CType(Me.Settings("YLabelsFont"), NameValueItem).Value, Renvetro.Data.Styles.StyleFont)
            Else
                Me.Settings.Add("YLabelsFont", Me.YLabelsFont)
            End If
        End If

        If factID = "" Or factID = "ChartColors" Then
            ' A new OptionsChartColorSets is the enum's zero value, boxed only so that GetType
            ' yields the enum type for Enum.Parse and Enum.GetName.
            Dim testEnum As System.Enum = CType(New OptionsChartColorSets, System.Enum)

            If Me.Settings.Contains("ChartColors") Then
                ' The stored value must be a String naming a member; for example "Classic" parses
                ' to OptionsChartColorSets.Classic, and a name that matches no member makes
                ' Enum.Parse throw.
                Me.ChartColors = CType([Enum].Parse(testEnum.GetType(), CType(CType(Me.Settings("ChartColors"), NameValueItem).Value, String)), OptionsChartColorSets)
            Else
                ' The collection receives the member name, for example "Classic" for the default,
                ' rather than the numeric value, which matches what the parse step above expects.
                Me.Settings.Add("ChartColors", System.Enum.GetName(testEnum.GetType(), Me.ChartColors))
            End If
        End If

        If factID = "" Or factID = "Use3D" Then
            If Me.Settings.Contains("Use3D") Then
                ' CBool accepts either a stored Boolean or a string such as "True".
                Me.Use3D = CBool(CType(Me.Settings("Use3D"), NameValueItem).Value)
            Else
                Me.Settings.Add("Use3D", Me.Use3D)
            End If
        End If
        'chartReduced images do we even want it in the model?  Let's leave it out for now. 2006-01-26
    End Sub
    Public ReadOnly Property Settings() As ISettingItemCollection
        Get
            Return Me._settings
        End Get
    End Property

    Private _titleFont As Renvetro.Data.Styles.StyleFont
    Private _legendFont As Renvetro.Data.Styles.StyleFont
    Private _xLabelsFont As Renvetro.Data.Styles.StyleFont
    Private _yLabelsFont As Renvetro.Data.Styles.StyleFont
    ''' <summary>
    ''' Classic is the color set used when the collection has no "ChartColors" item.
    ''' </summary>
    Private _chartColors As OptionsChartColorSets = OptionsChartColorSets.Classic
    Private _use3D As Boolean = True
    Private _settings As ISettingItemCollection
    ''' <summary>
    ''' Set to True only while Save is writing the items.
    ''' </summary>
    Private _ignoreFactChanged As Boolean = False

    Public Property TitleFont() As Renvetro.Data.Styles.StyleFont
        Get
            ' The default is created lazily, so assigning Nothing makes the next read rebuild the
            ' Arial 12 font.
            If Me._titleFont Is Nothing Then
                Me._titleFont = New Renvetro.Data.Styles.StyleFont("Arial", "12")
            End If
            Return Me._titleFont
        End Get
        Set(ByVal value As Renvetro.Data.Styles.StyleFont)
            Me._titleFont = value
            Me.OnPropertyChanged("TitleFont")
        End Set
    End Property
    Public Property LegendFont() As Renvetro.Data.Styles.StyleFont
        Get
            If Me._legendFont Is Nothing Then
                Me._legendFont = New Renvetro.Data.Styles.StyleFont("Arial", "9")
            End If
            Return Me._legendFont
        End Get
        Set(ByVal value As Renvetro.Data.Styles.StyleFont)
            Me._legendFont = value
            Me.OnPropertyChanged("LegendFont")
        End Set
    End Property

    ''' <summary>
    ''' Save indexes every key directly and relies on the constructor's LoadSettings having added
    ''' any key that was missing. An exception ends the sequence inside the empty Catch, so items
    ''' after the failing one are not written.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            Me._ignoreFactChanged = True
            Dim testEnum As System.Enum
            With Me.Settings("TitleFont")
                .Value = Me.TitleFont
                .Save()
            End With
            With Me.Settings("LegendFont")
                .Value = Me.LegendFont
                .Save()
            End With
            With Me.Settings("XLabelsFont")
                .Value = Me.XLabelsFont
                .Save()
            End With
            With Me.Settings("YLabelsFont")
                .Value = Me.YLabelsFont
                .Save()
            End With
            testEnum = CType(New OptionsChartColorSets, System.Enum)
            With Me.Settings("ChartColors")
                .Value = System.Enum.GetName(testEnum.GetType(), Me.ChartColors)
                .Save()
            End With
            With Me.Settings("Use3D")
                .Value = Me.Use3D
                .Save()
            End With
        Catch
        Finally
            ' Finally clears the flag whether the writes succeeded or failed.
            Me._ignoreFactChanged = False
        End Try
    End Sub


    Public Property XLabelsFont() As Renvetro.Data.Styles.StyleFont
        Get
            If Me._xLabelsFont Is Nothing Then
                Me._xLabelsFont = New Renvetro.Data.Styles.StyleFont("Arial", "8")
            End If
            Return Me._xLabelsFont
        End Get
        Set(ByVal value As Renvetro.Data.Styles.StyleFont)
            Me._xLabelsFont = value
            Me.OnPropertyChanged("XLabelsFont")
        End Set
    End Property
    Public Property YLabelsFont() As Renvetro.Data.Styles.StyleFont
        Get
            If Me._yLabelsFont Is Nothing Then
                Me._yLabelsFont = New Renvetro.Data.Styles.StyleFont("Arial", "8")
            End If
            Return Me._yLabelsFont
        End Get
        Set(ByVal value As Renvetro.Data.Styles.StyleFont)
            Me._yLabelsFont = value
            Me.OnPropertyChanged("YLabelsFont")
        End Set
    End Property
    Public Property ChartColors() As OptionsChartColorSets
        Get
            Return Me._chartColors
        End Get
        Set(ByVal value As OptionsChartColorSets)
            Me._chartColors = value
            Me.OnPropertyChanged("ChartColors")
        End Set
    End Property
    Public Property Use3D() As Boolean
        Get
            Return Me._use3D
        End Get
        Set(ByVal value As Boolean)
            Me._use3D = value
            Me.OnPropertyChanged("Use3D")
        End Set
    End Property

    ''' <summary>
    ''' Each legacy item is removed through DataItem.Remove, so every item found under these keys
    ''' must be a DataItem. Keys that are absent are skipped.
    ''' </summary>
    Private Sub ProcessOldSettings()
        If Me.Settings.Contains("fontcharttitle") Then
            CType(Me.Settings("fontcharttitle"), DataItem).Remove()
        End If
        If Me.Settings.Contains("fontchartlegend") Then
            CType(Me.Settings("fontchartlegend"), DataItem).Remove()
        End If
        If Me.Settings.Contains("fontchartxlabels") Then
            CType(Me.Settings("fontchartxlabels"), DataItem).Remove()
        End If
        If Me.Settings.Contains("fontchartylabels") Then
            CType(Me.Settings("fontchartylabels"), DataItem).Remove()
        End If
        If Me.Settings.Contains("fontSeriesFormatID") Then
            CType(Me.Settings("fontSeriesFormatID"), DataItem).Remove()
        End If
        If Me.Settings.Contains("charts3D") Then
            CType(Me.Settings("charts3D"), DataItem).Remove()
        End If
    End Sub

End Class
