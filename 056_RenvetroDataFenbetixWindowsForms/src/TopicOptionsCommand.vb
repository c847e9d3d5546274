''' <summary>
''' Topic options: alignment and paragraph spacing ("general").
''' </summary>
Public Class TopicOptionsCommand
    Inherits OptionsCommand

    Public Sub New(ByVal id As String, ByVal contentModel As ContentModel, ByVal settings As ISettingItemCollection)
        ' The content model goes to the base class, and AddPages below hands it on to the General
        ' page.
        MyBase.New(id, contentModel, settings)
    End Sub

    Protected Overrides ReadOnly Property Title() As String
        Get
            Return "Topic Options"
        End Get
    End Property

    Protected Overrides ReadOnly Property UpdateMessage() As String
        Get
            Return "TopicOptions"
        End Get
    End Property

    Protected Overrides Function AddPages(ByVal dialog As OptionsDialog) As DataItem
        ' The page and the return value share one wrapper over Settings, so edits made on the page
        ' show in the object returned to the caller.
        Dim wrapper As New TopicSettingsWrapper(Settings)
        Dim general As New TopicGeneral
        general.Contentmodel = ContentModel
        general.Settings = wrapper
        dialog.AddPage("general", "General", general)
        Return wrapper
    End Function
End Class
