''' <summary>
''' Declares SettingsPanel, which has no members in this declaration.
''' </summary>
Public Class SettingsPanel

End Class
