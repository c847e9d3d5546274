''' <summary>
''' Chart options: colour set ("colors") and 2D/3D ("type").
''' </summary>
Public Class ChartOptionsCommand
    Inherits OptionsCommand

    Public Sub New(ByVal id As String, ByVal contentModel As ContentModel, ByVal settings As ISettingItemCollection)
        MyBase.New(id, contentModel, settings)
    End Sub

    Protected Overrides ReadOnly Property Title() As String
        Get
            Return "Chart Options"
        End Get
    End Property

    Protected Overrides ReadOnly Property UpdateMessage() As String
        Get
            ' The message name the content model passes to its observers after OK.
            Return "ChartOptions"
        End Get
    End Property

    Protected Overrides Function AddPages(ByVal dialog As OptionsDialog) As DataItem
        ' The colour page and the type page share one wrapper, so all edits collect in it. It is
        ' returned so OptionsCommand can save it on OK. The keys "colors" and "type" are what
        ' Execute(args) can select.
        Dim wrapper As New ChartSettingsWrapper(Settings)
        Dim colors As New ChartColors
        colors.Settings = wrapper
        dialog.AddPage("colors", "Colors", colors)
        Dim type As New ChartType
        type.Settings = wrapper
        dialog.AddPage("type", "Type", type)
        Return wrapper
    End Function
End Class
