' PDF export provider: the constructor sets its ID and the save dialog's extension and filter, and
' both export paths write the provider itself, as the document, through a new C1 PdfExporter with
' its options dialog turned off.
Imports C1.C1Preview.Export
Imports IPublishingProvider=Renvetro.Publish.IPublishProvider

Public Class C1PdfExportProvider
    Inherits C1ExportProviderBase

    Sub New()
        MyBase.New()
        Me.ID = "PdfExportProvider"
        Me.DefaultExt = "pdf"
        Me.Filter = "PDF files (*.pdf)|*.pdf"


    End Sub


    Public Overrides Sub Go(ByVal args() As Object)
        MyBase.Go(args)
    End Sub

    Public Overrides Sub ExportToFile(ByVal fileName As String)
        Dim PdfExporter As New PdfExporter
        PdfExporter.ShowOptions = False
        PdfExporter.Document = Me
        PdfExporter.Export(fileName)

    End Sub

    Public Overrides Sub ExportToStream(ByVal st As System.IO.Stream)
        Dim PdfExporter As New PdfExporter
        PdfExporter.ShowOptions = False
        PdfExporter.Document = Me
        PdfExporter.Export(st)
    End Sub


End Class
