' Exposes a topic's paragraph formatting (alignment, spacing before and after, line spacing,
' default font) as properties backed by the "Document" style inside the topic's "Styles" setting.
' The constructor strips obsolete keys, then LoadSettings reads through DefaultDocumentStyle. The
' first read of DefaultDocumentStyle runs GetDefaultDocumentStyle, which finds or creates the
' Styles setting and the Document style, fills missing parts and drops the older flat keys. Save
' copies the properties back into that style and saves the Styles setting with change events
' muted, while a FactChanged on Styles from elsewhere reloads the properties.
Imports Renvetro.Data.Styles
Imports System.Xml.Serialization
Imports Renvetro.Fact

Public Class TopicSettingsWrapper
    Inherits DataItem


#Region "Variables"

    ''' <summary>
    ''' WithEvents so _settings_FactChanged receives the collection's changes.
    ''' </summary>
    Private WithEvents _settings As ISettingItemCollection
    Private _alignment As OptionsTopicAlignment = OptionsTopicAlignment.Left
    Private _spacingBefore As ParagraphSpacing = ParagraphSpacing.Small
    Private _spacingAfter As ParagraphSpacing = ParagraphSpacing.Medium
    Private _lineSpacing As LineSpacing = LineSpacing.Single
    Private _defaultFont As StyleFont
    ''' <summary>
    ''' True only inside Save, so FactChanged raised by saving the Styles setting doesn't reload the
    ''' properties being written.
    ''' </summary>
    Private _ignoreFactChanged As Boolean = False
    ''' <summary>
    ''' The "Styles" setting; assigned only in GetDefaultDocumentStyle, so it stays Nothing until
    ''' DefaultDocumentStyle is first read.
    ''' </summary>
    Private _documentStylesSetting As SettingItem
    ''' <summary>
    ''' Cache of the Document style, filled lazily by the DefaultDocumentStyle getter.
    ''' </summary>
    Private _defaultdocumentStyle As StyleItem

#End Region

    ''' <summary>
    ''' Creates TopicSettings on the topic
    ''' </summary>
    Public Sub New(ByVal topicSettings As ISettingItemCollection)
        _settings = topicSettings

        ProcessOldSettings()
        ' Guarded so an empty collection is never indexed at 0.
        If _settings.Count > 0 Then
            _settings(0).Save()
        End If

        ' Reading DefaultDocumentStyle here ensures _documentStylesSetting is set before Save or
        ' GetDefaultFontSettings use it.
        LoadSettings()
    End Sub

#Region "Properties"

    Public Property Alignment As OptionsTopicAlignment
        Get
            Return _alignment
        End Get
        Set(ByVal value As OptionsTopicAlignment)
            _alignment = value

            Me.OnPropertyChanged("Alignment")
        End Set
    End Property

    Public Property SpacingBefore As ParagraphSpacing
        Get
            Return _spacingBefore
        End Get
        Set(ByVal value As ParagraphSpacing)
            _spacingBefore = value

            OnPropertyChanged("SpacingBefore")
        End Set
    End Property

    Public Property SpacingAfter As ParagraphSpacing
        Get
            Return _spacingAfter
        End Get
        Set(ByVal value As ParagraphSpacing)
            _spacingAfter = value

            OnPropertyChanged("SpacingAfter")
        End Set
    End Property

    Public Property LineSpacing As LineSpacing
        Get
            Return _lineSpacing
        End Get
        Set(ByVal value As LineSpacing)
            _lineSpacing = value

            OnPropertyChanged("LineSpacing")
        End Set
    End Property


    Public Property DefaultFont As StyleFont
        Get
            If _defaultFont Is Nothing Then
                ' Arial fallback, also used as the font of a newly created Document style in
                ' GetDefaultDocumentStyle.
                _defaultFont = New StyleFont("Arial", "10", False, False)
            End If

            Return _defaultFont
        End Get
        Set(ByVal value As StyleFont)
            _defaultFont = value

            Me.OnPropertyChanged("DefaultFont")
        End Set
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property Settings As ISettingItemCollection
        Get
            Return _settings
        End Get
    End Property

#End Region

#Region "Methods"

    Private Sub LoadSettings()

        ' Alignment is matched by substring on the lowercased value, with center checked before
        ' right and anything else treated as Left. For example, "TopRight" becomes "topright" and
        ' maps to Right.
        If DefaultDocumentStyle.Alignment.Value.ToLower.Contains("center") Then
            Alignment = OptionsTopicAlignment.Center
        ElseIf DefaultDocumentStyle.Alignment.Value.ToLower.Contains("right") Then
            Alignment = OptionsTopicAlignment.Right
        Else
            Alignment = OptionsTopicAlignment.Left
        End If
        ' Spacing, line spacing and font are copied unchanged through the setters.
        SpacingBefore = DefaultDocumentStyle.Spacing.SpacingBefore
        SpacingAfter = DefaultDocumentStyle.Spacing.SpacingAfter
        LineSpacing = DefaultDocumentStyle.Spacing.LineSpacing

        DefaultFont = DefaultDocumentStyle.Font

    End Sub

    ''' <summary>
    ''' Maps the property back to a top-row alignment (Left to TopLeft, Center to TopCenter, Right
    ''' to TopRight), writes spacing and font into the cached Document style, then saves the whole
    ''' Styles setting once. Finally clears the flag even if saving throws.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            _ignoreFactChanged = True

            Select Case Alignment
                Case OptionsTopicAlignment.Left
                    DefaultDocumentStyle.Alignment = AlignmentEnumClass.TopLeft

                Case OptionsTopicAlignment.Center
                    DefaultDocumentStyle.Alignment = AlignmentEnumClass.TopCenter

                Case OptionsTopicAlignment.Right
                    DefaultDocumentStyle.Alignment = AlignmentEnumClass.TopRight
            End Select

            DefaultDocumentStyle.Spacing.SpacingBefore = SpacingBefore
            DefaultDocumentStyle.Spacing.SpacingAfter = SpacingAfter
            DefaultDocumentStyle.Spacing.LineSpacing = LineSpacing

            DefaultDocumentStyle.Font = DefaultFont

            _documentStylesSetting.Save()

        Catch
            Throw
        Finally
            _ignoreFactChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' Removes keys of the older format, each only if present.
    ''' </summary>
    Private Sub ProcessOldSettings()
        If Settings.Contains("paradoublespace") Then
            Settings("paradoublespace").Remove()
        End If

        If Settings.Contains("defaultfont") Then
            Settings("defaultfont").Remove()
        End If

        If Settings.Contains("defaultFontOrgchart") Then
            Settings("defaultFontOrgchart").Remove()
        End If
        If Settings.Contains("formatParagraph") Then
            Settings("formatParagraph").Remove()
        End If

    End Sub

#End Region

#Region "Event Handlers"

    Private Sub _settings_FactChanged(ByVal sender As Object, ByVal e As FactChangedEventArgs) Handles _settings.FactChanged
        ' Only a change to the Styles setting triggers a reload; other keys are ignored.
        If Not _ignoreFactChanged Then
            If e.Item.ID = "Styles" Then
                LoadSettings()
            End If
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Returns the cached Document style instance, the same one Save writes into, loading it on
    ''' first use.
    ''' </summary>
    Public Function GetParagraphSettings() As StyleItem
        Return DefaultDocumentStyle 'getting paragraph settings
    End Function

    ''' <summary>
    ''' Builds a new dictionary on each call, holding one entry that maps "DefaultFont" to the
    ''' Styles setting.
    ''' </summary>
    Public Function GetDefaultFontSettings() As Dictionary(Of String, SettingItem)
        Dim _defaultFontSetting As New Dictionary(Of String, SettingItem)
        ' The constructor replaced the old DefaultFont key with the "Styles" setting, whose
        ' Document style holds the default font.
        _defaultFontSetting.Add("DefaultFont", _documentStylesSetting)

        Return _defaultFontSetting
    End Function

    Public Property DefaultDocumentStyle As StyleItem
        Get
            If _defaultdocumentStyle Is Nothing Then
                _defaultdocumentStyle = GetDefaultDocumentStyle()
            End If
            Return _defaultdocumentStyle
        End Get
        Set(value As StyleItem)
            ' When the Styles setting is not yet known, only the cache changes; in either case
            ' nothing is persisted until Save.
            _defaultdocumentStyle = value
            If Not _documentStylesSetting Is Nothing Then
                ' Only the "Document" style of the collection is replaced, in its place.
                Dim docStyles As StyleCollection = DirectCast(DirectCast(_documentStylesSetting, NameValueItem).Value, StyleCollection)
                If docStyles.Contains("Document") Then
                    docStyles(docStyles.IndexOf(docStyles("Document"))) = value
                Else
                    docStyles.Add(value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Finds the Styles setting, or adds one holding StyleCollection.CreateDefaultDocumentStyles(),
    ''' and remembers it in _documentStylesSetting; then finds or adds the Document style. A missing
    ''' Spacing is filled with Small before, Medium after and single line spacing, matching the
    ''' field defaults, and a missing Alignment gets TopLeft. Only the Spacing repair sets changed
    ''' and saves the Styles setting at once; other repairs and a newly added style persist with the
    ''' next Save.
    ''' </summary>
    Private Function GetDefaultDocumentStyle() As StyleItem
        Dim changed As Boolean
        Dim documentStyle As StyleItem
        Dim docStyles As StyleCollection
        If _settings.Contains("Styles") Then
            _documentStylesSetting = _settings("Styles")
            docStyles = DirectCast(DirectCast(_documentStylesSetting, NameValueItem).Value, StyleCollection)
        Else
            docStyles = StyleCollection.CreateDefaultDocumentStyles()
            'Create a default document style
            _documentStylesSetting = _settings.Add("Styles", docStyles)
        End If

        documentStyle = Nothing

        If docStyles.Contains("Document") Then
            documentStyle = docStyles("Document") 'For now the document is just Document and all paragraphs have the same style options
        Else
            documentStyle = New StyleItem("Document") 'For now the document is just Document and all paragraphs have the same style options
            documentStyle.Alignment = AlignmentEnumClass.TopLeft
            documentStyle.Font = Me.DefaultFont
            docStyles.Add(documentStyle)
        End If
        changed = False
        With documentStyle
            If .Spacing Is Nothing Then
                .Spacing = New StyleSpacing
                .Spacing.SpacingAfter = ParagraphSpacing.Medium
                .Spacing.SpacingBefore = ParagraphSpacing.Small
                .Spacing.LineSpacing = LineSpacing.Single
                changed = True
            End If
            If .Alignment Is Nothing Then
                .Alignment = AlignmentEnumClass.TopLeft
            End If
        End With

        'remove old settings since they were replaced above with the style settings
        If _settings.Contains("Alignment") Then
            _settings.Remove("Alignment")
        End If
        If _settings.Contains("SpacingBefore") Then
            _settings.Remove("SpacingBefore")
        End If
        If _settings.Contains("SpacingAfter") Then
            _settings.Remove("SpacingAfter")
        End If
        If _settings.Contains("LineSpacing") Then
            _settings.Remove("LineSpacing")
        End If
        If _settings.Contains("DefaultFont") Then
            _settings.Remove("DefaultFont")
        End If

        If changed Then
            _documentStylesSetting.Save()
        End If
        Return documentStyle
    End Function

    ''' <summary>
    ''' Reads the collection directly rather than the cache; returns Nothing when the key is missing
    ''' or reading and casting its value throws.
    ''' </summary>
    Public ReadOnly Property DocumentStyles As StyleCollection
        Get
            If _settings.Contains("Styles") Then
                Try
                    Return DirectCast(DirectCast(_settings("Styles"), NameValueItem).Value, StyleCollection)
                Catch ex As Exception
                    Return Nothing
                End Try
            Else
                Return Nothing
            End If
        End Get
    End Property


End Class

''' <summary>
''' Numbering starts at 1, so no member has the value 0.
''' </summary>
Public Enum OptionsChartColorSets As Integer
    Classic = 1
    Colorful = 2
    Sky = 3
    EarthTones = 4
    ModernBusiness = 5
    BrownSugar = 6
    Professional = 7
    SandAndSky = 8
    Simple = 9
    HighContrast = 10
End Enum

''' <summary>
''' Each value 0 to 2 has its own case in Save's Select Case.
''' </summary>
Public Enum OptionsTopicAlignment As Integer
    Left = 0
    Center = 1
    Right = 2
End Enum
