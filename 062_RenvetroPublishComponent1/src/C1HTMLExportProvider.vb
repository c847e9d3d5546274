' HTML export provider: the constructor sets its ID and the save dialog's extension and filter,
' and ExportToFile writes the provider itself, as the document, through a C1 HtmlExporter with its
' options dialog turned off.
Imports C1.C1Preview.Export
Imports IPublishingProvider=Renvetro.Publish.IPublishProvider
Public Class C1HTMLExportProvider
    Inherits C1ExportProviderBase

    Sub New()
        MyBase.New()
        Me.ID = "HTMLExportProvider"
        Me.DefaultExt = "htm"
        Me.Filter = "HTML files (*.htm)|*.htm"
    End Sub

    Public Overrides Sub Go(ByVal args() As Object)
        MyBase.Go(args)
    End Sub

    Public Overrides Sub ExportToFile(ByVal fileName As String)
        Dim htmlExporter As New HtmlExporter()
        htmlExporter.ShowOptions = False
        htmlExporter.Document = Me
        htmlExporter.Export(fileName)


    End Sub

    Public Overrides Sub ExportToStream(ByVal st As System.IO.Stream)
        MsgBox("C1HTMLExportProvider.ExportToStream not implemented")
    End Sub
End Class
