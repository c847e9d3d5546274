' Exports the built document to an RTF file, showing a progress window while the export runs and
' turning the exporter's progress fractions into ProgressChanged percentages.
Imports System.ComponentModel
Imports C1.C1Preview

Public Class C1RtfExportProvider
    Inherits C1ExportProviderBase

    ' Methods
    Public Sub New()
        Me.ID = "RtfExportProvider"
        Me.DefaultExt = "rtf"
        Me.Filter = "Rich Text Format (*.rtf)|*.rtf"
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so assigning an exporter connects exp_LongOperation, and clearing it
    ''' disconnects it.
    ''' </summary>
    Private WithEvents exp As Export.RtfExporter
    Public Overrides Sub ExportToFile(ByVal fileName As String)
        Dim dlg As New BuildingDocumentDialog
        dlg.Text = "Generating RTF document"
        ' The dialog is shown modeless and fed by ProgressChanged; DoEvents lets it paint before
        ' the export blocks the thread.
        dlg.Show()
        AddHandler ProgressChanged, AddressOf dlg.NotifyProgressChanged
        Try
            Application.DoEvents()

            exp = New Export.RtfExporter
            exp.ShowOptions = False
            exp.Document = Me
            exp.Export(fileName)
        Finally
            RemoveHandler ProgressChanged, AddressOf dlg.NotifyProgressChanged
            dlg.Close()
            exp = Nothing
        End Try
    End Sub

    Private Sub exp_LongOperation(ByVal sender As Object, ByVal e As C1.C1Preview.LongOperationEventArgs) Handles exp.LongOperation
        Dim args As ProgressChangedEventArgs
        ' Complete is a fraction: 0.42 gives 42, and any value of 1 or more reports 100.
        If e.Complete >= 1 Then
            args = New ProgressChangedEventArgs(100, "Generating RTF document...")
        Else
            args = New ProgressChangedEventArgs(CType(e.Complete * 100, Integer), "Generating RTF document...")
        End If
        OnProgressChanged(Me, args)
    End Sub

    Public Overrides Sub ExportToStream(ByVal st As System.IO.Stream)
        MsgBox("C1RtfExportProvider.ExportToStream not implemented")
    End Sub
End Class
