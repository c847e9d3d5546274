Namespace Renvetro.Core.Reports

    ''' <summary>
    ''' Shows the reports of a document; ReportId picks one report to start on.
    ''' </summary>
    Public Interface IReporter
        Sub Go(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object, Optional ByVal ReportId As String = Nothing)
    End Interface

End Namespace
