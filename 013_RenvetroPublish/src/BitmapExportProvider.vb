''' <summary>
''' Image export provider that only sets its ID to "BitmapExportProvider".
''' </summary>
Public Class BitmapExportProvider : Inherits ImageExportProvider

    Public Sub New()
        MyBase.New()
        MyBase.ID = "BitmapExportProvider"
    End Sub

End Class
