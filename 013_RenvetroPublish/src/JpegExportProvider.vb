''' <summary>
''' Image export provider that only sets its ID to "JpegExportProvider".
''' </summary>
Public Class JpegExportProvider : Inherits ImageExportProvider

    Public Sub New()
        MyBase.new()
        MyBase.ID = "JpegExportProvider"
    End Sub

End Class
