Option Strict On
Option Explicit On


Namespace My

    ''' <summary>
    ''' The browser window's layout, saved on close and restored on the next start. Defaults are the
    ''' designer's.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property RanOnce() As Boolean
            Get
                Return CType(Me("RanOnce"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("RanOnce") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property Maximized() As Boolean
            Get
                Return CType(Me("Maximized"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Maximized") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>
        Public Property Location() As Global.System.Drawing.Point
            Get
                Return CType(Me("Location"), Global.System.Drawing.Point)
            End Get
            Set(ByVal value As Global.System.Drawing.Point)
                Me("Location") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("643, 477")>
        Public Property Size() As Global.System.Drawing.Size
            Get
                Return CType(Me("Size"), Global.System.Drawing.Size)
            End Get
            Set(ByVal value As Global.System.Drawing.Size)
                Me("Size") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("214")>
        Public Property SplitterDistance() As Integer
            Get
                Return CType(Me("SplitterDistance"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("SplitterDistance") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("100")>
        Public Property ColumnWidth0() As Integer
            Get
                Return CType(Me("ColumnWidth0"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ColumnWidth0") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("60")>
        Public Property ColumnWidth1() As Integer
            Get
                Return CType(Me("ColumnWidth1"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ColumnWidth1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("60")>
        Public Property ColumnWidth2() As Integer
            Get
                Return CType(Me("ColumnWidth2"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ColumnWidth2") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.Renvetro.VentureCapitalBrowser.My.MySettings
            Get
                Return Global.Renvetro.VentureCapitalBrowser.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
