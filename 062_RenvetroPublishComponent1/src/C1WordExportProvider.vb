' Writes the same RTF export under a Word name, extension and filter.
Imports C1.C1Preview

Public Class C1WordExportProvider
    Inherits C1RtfExportProvider

    ' Methods
    Public Sub New()
        Me.ID = "WordExportProvider"
        Me.DefaultExt = "doc"
        Me.Filter = "Word Document (*.doc)|*.doc"
    End Sub

End Class
