' Mirrors a table's display settings (culture, currency symbol, headings, grid lines, freeze
' panes, entry-cell font and colours, default font) between typed properties and a named setting
' collection. The loading constructor first deletes obsolete lowercase keys. It then runs
' LoadSettings, which copies each stored value into its property or, when the key is absent, adds
' the key with the property's current value, so every key exists afterwards. Save writes all
' properties back into their items and saves each one while a flag mutes the collection's
' FactChanged event. Outside Save, that event reloads just the changed key through LoadSettings.
Imports Renvetro.Data.Styles
Imports Renvetro.Fact
Imports System.Globalization
Imports System.Xml.Serialization

''' <summary>
''' Wraps the settings for a table
''' </summary>
Public Class TableSettingsWrapper
    Inherits DataItem

#Region "Variables"

    ''' <summary>
    ''' The collection the wrapper reads from and writes to; WithEvents lets _settings_FactChanged
    ''' receive its FactChanged event.
    ''' </summary>
    Private WithEvents _settings As ISettingItemCollection
    Private _currencySymbol As String
    ''' <summary>
    ''' Field defaults are the values LoadSettings adds to the collection when a key is missing.
    ''' </summary>
    Private _showHeadings As Boolean = True
    Private _showGridLines As Boolean = False
    Private _entryCellFont As StyleFont
    ''' <summary>
    ''' Colours are kept as strings and stored in the collection in that form.
    ''' </summary>
    Private _entryCellForecolor As String = "Blue"
    Private _entryCellBackcolor As String = "White"
    Private _useFreezePanes As Boolean = True
    Private _defaultFont As StyleFont
    ''' <summary>
    ''' True only while Save runs, so any FactChanged raised as items are saved doesn't re-enter
    ''' LoadSettings and overwrite the values being written.
    ''' </summary>
    Private _ignoreFactChanged As Boolean = False
    ''' <summary>
    ''' Nothing until first read; the CultureName getter then fills it from the current culture.
    ''' </summary>
    Private _cultureName As String

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Leaves the collection unset and skips loading, so properties keep their field defaults.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal tableSettings As ISettingItemCollection)
        _settings = tableSettings

        ' Runs before LoadSettings so obsolete keys are gone before current keys are read or
        ' added.
        ProcessOldSettings()

        LoadSettings()
    End Sub

#End Region

#Region "Properties"

    Public Property DefaultFont As StyleFont
        Get
            ' On first read a Verdana StyleFont is built; this is also the value added to the
            ' collection when it has no DefaultFont key.
            If _defaultFont Is Nothing Then
                _defaultFont = New StyleFont("Verdana", "10", False, False)
            End If

            Return _defaultFont
        End Get
        Set(ByVal value As StyleFont)
            _defaultFont = value

            Me.OnPropertyChanged("DefaultFont")
        End Set
    End Property

    ''' <summary>
    ''' Falls back to CultureInfo.CurrentCulture.Name on first read; unlike the other setters, this
    ''' one raises no property-change notification.
    ''' </summary>
    Public Property CultureName() As String
        Get
            If _cultureName Is Nothing Then
                _cultureName = CultureInfo.CurrentCulture.Name
            End If
            Return _cultureName
        End Get
        Set(value As String)
            _cultureName = value
        End Set
    End Property

    Public Property CurrencySymbol As String
        Get
            If _currencySymbol Is Nothing Then
                ' Taken from CultureInfo.CurrentCulture on first read, independently of the
                ' CultureName property.
                _currencySymbol = CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol
            End If

            Return _currencySymbol
        End Get
        Set(ByVal value As String)
            _currencySymbol = value

            Me.OnPropertyChanged("CurrencySymbol")
        End Set
    End Property

    Public Property ShowHeadings As Boolean
        Get
            Return _showHeadings
        End Get
        Set(ByVal value As Boolean)
            _showHeadings = value

            Me.OnPropertyChanged("ShowHeadings")
        End Set
    End Property

    Public Property ShowGridLines As Boolean
        Get
            Return _showGridLines
        End Get
        Set(ByVal value As Boolean)
            _showGridLines = value

            Me.OnPropertyChanged("ShowGridLines")
        End Set
    End Property

    Public Property UseFreezePanes As Boolean
        Get
            Return _useFreezePanes
        End Get
        Set(ByVal value As Boolean)
            _useFreezePanes = value

            Me.OnPropertyChanged("UseFreezePanes")
        End Set
    End Property

    Public Property EntryCellFont As StyleFont
        Get
            ' Same lazy default as DefaultFont but a separate instance, so changing one font
            ' object leaves the other unchanged.
            If _entryCellFont Is Nothing Then
                _entryCellFont = New StyleFont("Verdana", "10", False, False)
            End If

            Return _entryCellFont
        End Get
        Set(ByVal value As StyleFont)
            _entryCellFont = value

            Me.OnPropertyChanged("EntryCellFont")
        End Set
    End Property

    Public Property EntryCellForecolor As String
        Get
            Return _entryCellForecolor
        End Get
        Set(ByVal value As String)
            _entryCellForecolor = value

            Me.OnPropertyChanged("EntryCellForecolor")
        End Set
    End Property

    Public Property EntryCellBackcolor As String
        Get
            Return _entryCellBackcolor
        End Get
        Set(ByVal value As String)
            _entryCellBackcolor = value

            Me.OnPropertyChanged("EntryCellBackcolor")
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Synchronises properties with the collection key by key. An empty factID processes all nine
    ''' keys; a matching key name processes only that one, and any other name does nothing. For each
    ''' selected key, a stored NameValueItem value is assigned through the property setter, while a
    ''' missing key is added holding the current property value, which is how defaults first reach
    ''' the collection. Example: factID "ShowGridLines" with that key present sets ShowGridLines
    ''' from the stored value and leaves the other eight properties untouched.
    ''' </summary>
    Private Sub LoadSettings(Optional ByVal factID As String = "")
        If factID = "" Or factID = "CultureName" Then
            If Settings.Contains("CultureName") Then
                CultureName = DirectCast(Settings("CultureName"), NameValueItem).Value
            Else
                Settings.Add("CultureName", CultureName)
            End If
        End If
        If factID = "" Or factID = "CurrencySymbol" Then
            If Settings.Contains("CurrencySymbol") Then
                CurrencySymbol = DirectCast(Settings("CurrencySymbol"), NameValueItem).Value
            Else
                Settings.Add("CurrencySymbol", CurrencySymbol)
            End If
        End If

        If factID = "" Or factID = "ShowHeadings" Then
            If Settings.Contains("ShowHeadings") Then
                ShowHeadings = DirectCast(Settings("ShowHeadings"), NameValueItem).Value
            Else
                Settings.Add("ShowHeadings", ShowHeadings)
            End If
        End If

        If factID = "" Or factID = "ShowGridLines" Then
            If Settings.Contains("ShowGridLines") Then
                ShowGridLines = DirectCast(Settings("ShowGridLines"), NameValueItem).Value
            Else
                Settings.Add("ShowGridLines", ShowGridLines)
            End If
        End If

        If factID = "" Or factID = "UseFreezePanes" Then
            If Settings.Contains("UseFreezePanes") Then
                UseFreezePanes = DirectCast(Settings("UseFreezePanes"), NameValueItem).Value
            Else
                Settings.Add("UseFreezePanes", UseFreezePanes)
            End If
        End If

        If factID = "" Or factID = "EntryCellFont" Then
            If Settings.Contains("EntryCellFont") Then
                ' Fonts are stored as StyleFont objects, so the stored value is cast rather than
                ' parsed.
                EntryCellFont = DirectCast(DirectCast(Settings("EntryCellFont"), NameValueItem).Value, StyleFont)
            Else
                Settings.Add("EntryCellFont", EntryCellFont)
            End If
        End If

        If factID = "" Or factID = "EntryCellForecolor" Then
            If Settings.Contains("EntryCellForecolor") Then
                EntryCellForecolor = DirectCast(Settings("EntryCellForecolor"), NameValueItem).Value
            Else
                Settings.Add("EntryCellForecolor", EntryCellForecolor)
            End If
        End If

        If factID = "" Or factID = "EntryCellBackcolor" Then
            If Settings.Contains("EntryCellBackcolor") Then
                EntryCellBackcolor = DirectCast(Settings("EntryCellBackcolor"), NameValueItem).Value
            Else
                Settings.Add("EntryCellBackcolor", EntryCellBackcolor)
            End If
        End If

        If factID = "" Or factID = "DefaultFont" Then
            If Settings.Contains("DefaultFont") Then
                DefaultFont = DirectCast(DirectCast(Settings("DefaultFont"), NameValueItem).Value, StyleFont)
            Else
                Settings.Add("DefaultFont", DefaultFont)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Kept out of XML serialization, so only the typed properties form the serialized state.
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property Settings As ISettingItemCollection
        Get
            Return _settings
        End Get
    End Property

    ''' <summary>
    ''' Relies on every key being present, which LoadSettings in the loading constructor ensures.
    ''' Each item receives its property value and is saved on its own. The flag is raised first so
    ''' FactChanged from these saves doesn't reload properties mid-write. Finally clears the flag
    ''' even when a save throws, and the Catch rethrows the original exception unchanged.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            _ignoreFactChanged = True

            With DirectCast(Settings("CurrencySymbol"), NameValueItem)
                .Value = CurrencySymbol
                .Save()
            End With

            With DirectCast(Settings("CultureName"), NameValueItem)
                .Value = CultureName
                .Save()
            End With

            With DirectCast(Settings("ShowHeadings"), NameValueItem)
                .Value = ShowHeadings
                .Save()
            End With

            With DirectCast(Settings("ShowGridLines"), NameValueItem)
                .Value = ShowGridLines
                .Save()
            End With

            With DirectCast(Settings("UseFreezePanes"), NameValueItem)
                .Value = UseFreezePanes
                .Save()
            End With

            With DirectCast(Settings("EntryCellFont"), NameValueItem)
                .Value = EntryCellFont
                .Save()
            End With

            With DirectCast(Settings("EntryCellBackcolor"), NameValueItem)
                .Value = EntryCellBackcolor
                .Save()
            End With

            With DirectCast(Settings("EntryCellForecolor"), NameValueItem)
                .Value = EntryCellForecolor
                .Save()
            End With

            With DirectCast(Settings("DefaultFont"), NameValueItem)
                .Value = DefaultFont
                .Save()
            End With

        Catch
            Throw
        Finally
            _ignoreFactChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' Deletes obsolete lowercase keys, each only if present, so running it again on
    ''' already-cleaned settings does nothing.
    ''' </summary>
    Private Sub ProcessOldSettings()
        If Settings.Contains("currencysymbol") Then
            Settings("currencysymbol").Remove()
        End If
        If Settings.Contains("showrowheading") Then
            Settings("showrowheading").Remove()
        End If

        If Settings.Contains("showcolheading") Then
            Settings("showcolheading").Remove()
        End If

        If Settings.Contains("showgridlines") Then
            Settings("showgridlines").Remove()
        End If

        If Settings.Contains("entrycellformat") Then
            Settings("entrycellformat").Remove()
        End If

        If Settings.Contains("entrycellformat2") Then
            Settings("entrycellformat2").Remove()
        End If

        If Settings.Contains("lockcolumnheaders") Then
            Settings("lockcolumnheaders").Remove()
        End If

        If Settings.Contains("tablefont") Then
            Settings("tablefont").Remove()
        End If
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub _settings_FactChanged(ByVal sender As Object, ByVal e As FactChangedEventArgs) Handles _settings.FactChanged
        ' Reloads only the key named by the changed item; events without an item, or raised during
        ' Save, are ignored.
        If Not _ignoreFactChanged AndAlso Not e.Item Is Nothing Then
            LoadSettings(e.Item.ID)
        End If
    End Sub

#End Region

End Class
