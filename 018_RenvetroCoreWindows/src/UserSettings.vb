''' <summary>
''' Typed wrapper over a user-scoped application settings store, where every getter treats a missing
''' or Nothing entry as absent and falls back to a built-in default. The scalar setters read the
''' current value first, and they write and raise PropertyChanged only when it differs. The Mru and
''' Templates setters write unconditionally and raise no notification. Only the AcrobatWarning
''' setter calls Save, so other changes persist only if a caller saves.
''' </summary>
Public Class UserSettings
    Inherits System.Configuration.ApplicationSettingsBase

    <Global.System.Configuration.UserScopedSettingAttribute()> _
    Public Property DesktopFont() As Global.System.Drawing.Font
        Get
            Try
                ' A Nothing entry goes through the same catch as a property the indexer cannot
                ' find, so both cases share one fallback.
                If Me("DesktopFont") Is Nothing Then
                    Throw New System.Configuration.SettingsPropertyNotFoundException
                End If
                Return CType(Me("DesktopFont"),Global.System.Drawing.Font)
            Catch e As System.Configuration.SettingsPropertyNotFoundException
                ' The default is the icon title font plus 2 points, so 9 pt becomes 11 pt. It is
                ' stored so that later reads find it instead of building a new font.
                Dim d As Drawing.Font = GetFont(System.Drawing.SystemFonts.IconTitleFont, 2)
                Me("DesktopFont") = d
                Return d
            End Try
        End Get
        Set
            ' Reading DesktopFont here may first store the default font. A Nothing value never
            ' equals the current font, so it is written.
            If Not Me.DesktopFont.Equals(value) Then
                Me("DesktopFont") = value
                Me.OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("DesktopFont"))
            End If
        End Set
    End Property

    ''' <summary>
    ''' If the family rejects the requested style, the constructor throws ArgumentException, and the
    ''' font is built again with the source font's style.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Drawing.Font, ByVal SizeOffset As Integer, _
      Optional ByVal Style As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular) As Drawing.Font
        Try
            Return New Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As ArgumentException
            Return New Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try

    End Function


    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("10")> _
    Public Property AutoBackupInterval() As Integer
        Get
            Try
                If Me("AutoBackupInterval") Is Nothing Then
                    Throw New System.Configuration.SettingsPropertyNotFoundException
                End If
                ' Only the not-found case is caught, so a stored value of another type surfaces as
                ' an InvalidCastException from DirectCast.
                Return DirectCast(Me("AutoBackupInterval"), Integer)
            Catch e As System.Configuration.SettingsPropertyNotFoundException
                Return 10
            End Try
        End Get
        Set
            ' The comparison goes through the getter, so an absent entry counts as 10. Setting 10
            ' on a fresh store therefore writes nothing and raises no event.
            If (Me.AutoBackupInterval <> value) Then
                Me("AutoBackupInterval") = value
                Me.OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("AutoBackupInterval"))
            End If
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property AutoBackup() As Boolean
        Get
            Try
                If Me("AutoBackup") Is Nothing Then
                    Throw New System.Configuration.SettingsPropertyNotFoundException
                End If
                Return DirectCast(Me("AutoBackup"), Boolean)
            Catch e As System.Configuration.SettingsPropertyNotFoundException
                ' An absent entry means backups are on.
                Return True
            End Try
        End Get
        Set
            If (Me.AutoBackup <> value) Then
                Me("AutoBackup") = value
                Me.OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("AutoBackup"))
            End If
        End Set
    End Property


    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property AcrobatWarning() As Boolean
        Get
            Try
                If Me("AcrobatWarning") Is Nothing Then
                    Throw New System.Configuration.SettingsPropertyNotFoundException
                End If
                Return DirectCast(Me("AcrobatWarning"), Boolean)
            Catch e As System.Configuration.SettingsPropertyNotFoundException
                Return True
            End Try
        End Get
        Set
            If (Me.AcrobatWarning <> value) Then
                Me("AcrobatWarning") = value
                Me.OnPropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("AcrobatWarning"))

                ' Save persists all user-scoped settings at once, including any unsaved changes to
                ' the other properties.
                Save()
            End If
        End Set
    End Property
    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property UseMru() As Boolean
        Get
            Try
                If Me("UseMru") Is Nothing Then
                    Throw New System.Configuration.SettingsPropertyNotFoundException
                End If
                Return DirectCast(Me("UseMru"), Boolean)
            Catch e As System.Configuration.SettingsPropertyNotFoundException
                Return True
            End Try
        End Get
        Set
            If (Me.UseMru <> value) Then
                Me("UseMru") = value
                Me.OnPropertyChanged(Me, _
                    New System.ComponentModel.PropertyChangedEventArgs("UseMru"))
            End If
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute()> _
    Public Property Mru() As FileMRUList
        Get
            Try
                If Me("Mru") Is Nothing Then
                    Throw New System.Configuration.SettingsPropertyNotFoundException
                End If
                Return CType(Me("Mru"), FileMRUList)
            Catch e As System.Configuration.SettingsPropertyNotFoundException
                ' A missing list is replaced by an empty one stored under Mru, so the next read
                ' finds it rather than creating another new list.
                Dim NewRecent As New FileMRUList()
                Me("Mru") = NewRecent
                Return NewRecent
            End Try
        End Get
        Set
            ' Unlike the scalar setters, this writes even an identical value and raises no
            ' PropertyChanged.
            Me("Mru") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute()> _
    Public Property Templates() As Templates
        Get
            Try
                If Me("Templates") Is Nothing Then
                    Throw New System.Configuration.SettingsPropertyNotFoundException
                End If
                Return CType(Me("Templates"), Templates)
            Catch e As System.Configuration.SettingsPropertyNotFoundException
                ' Like Mru, an empty Templates object is created and stored the first time the
                ' entry is missing.
                Dim NewTemplates As New Templates()
                Me("Templates") = NewTemplates
                Return NewTemplates
            End Try
        End Get
        Set
            Me("Templates") = value
        End Set
    End Property
End Class
