' Describes a page that receives an IWindowsDesktop through BeforeLoad, can be unloaded, and
' exposes help-topic and editor properties.
Imports Renvetro.Data.Command
Imports Renvetro.Collections



Public Interface IPage


    ReadOnly Property Pad() As Boolean

    Sub BeforeLoad(ByVal Desktop As IWindowsDesktop)
    Sub UnLoad()

    Property HelpTopic() As String
    ReadOnly Property Editor() As Editor.IEditorView
    ReadOnly Property MaxTitleWidth() As Integer


End Interface
