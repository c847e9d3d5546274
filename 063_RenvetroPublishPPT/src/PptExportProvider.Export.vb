''' <summary>
''' The file export: the slides are built in PowerPoint, saved under the file name, and
''' PowerPoint is closed again. Nothing is written when PowerPoint cannot be started.
''' </summary>
Partial Public Class PptExportProvider

    Public Sub ExportToFile(ByVal fileName As String)
        LoadStylesFromPublishDocument()
        BuildDocument()
        If ppPres Is Nothing Then Return
        Try
            ppPres.SaveAs(fileName)
        Finally
            ClosePowerPointApplication()
        End Try
    End Sub

End Class
