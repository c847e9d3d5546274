' Checks a web service for a product update and, when one is available, starts a separate
' downloader program with the update's URL. GetUpdateInfo calls the service and turns any
' exception into Nothing, showing a dialog only when not silent. ShowWebException picks the dialog
' text from the kind of failure. RunUpdateIfAvailable calls GetUpdateInfo silently, so no error
' dialog appears on that path.
Imports System.IO
Imports System.Web.Services.Protocols
Imports System.Windows.Forms

Public Class UpdateHelper

    Public Shared Function GetUpdateInfo(ByVal Silent As Boolean, ByVal SerialNumber As String, ByVal ProductId As String, ByVal Version As String) As Server_Updates.UpdateResult
        Dim ws As New Server_Updates.Services
        Try
            ' Silent goes to the service as well as controlling the local error dialog.
            Return ws.GetUpdate2(Silent, SerialNumber, ProductId, Version)
        Catch ex As Exception
            If Silent = False Then
                ShowWebException(ex)
            End If
            ' Every exception ends here, so callers cannot tell a failure type from the Nothing
            ' result.
            Return Nothing
        End Try
    End Function

    Friend Shared Sub ShowWebException(ByVal e As Exception)
        If TypeOf e Is SoapException Then
            Dim se As SoapException = CType(e, SoapException)
            Select Case se.Code
                Case SoapException.ClientFaultCode
                    If se.Detail IsNot Nothing Then
                        ' For client faults, text at Error/ErrorMessage in the detail is
                        ' preferred, and Exit Select skips the fallback to the fault's own
                        ' message.
                        Dim errorNode As Xml.XmlNode = se.Detail.SelectSingleNode("Error/ErrorMessage")
                        If errorNode IsNot Nothing Then
                            MessageBox.Show(errorNode.InnerText, "Invalid request to web server", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Select
                        End If
                    End If
                    MessageBox.Show(se.Message, "Invalid request to web server", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Case Else
                    ' Other fault codes get a generic retry message without details.
                    MessageBox.Show("An error occurred while trying to process your request. Please try again later.", "Invalid request to web server", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Select
        Else
            ' Non-SOAP exceptions, such as connection failures, include their own message.
            MessageBox.Show("An error occurred while trying to communicate with the web server. Please make sure you have a working internet connection before trying again." & vbCrLf & vbCrLf & "Details: " & e.Message, "Error connecting to web server", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Public Shared Sub LaunchDownload(ByVal UpdateInfo As Server_Updates.UpdateResult)
        ' The downloader must sit in the running application's folder.
        Dim downloaderFilename As String = Path.Combine(My.Application.Info.DirectoryPath, "Renvetro.Downloader.exe")
        If My.Computer.FileSystem.FileExists(downloaderFilename) Then
            ' The URL becomes the whole argument string, and UpdateInfo must not be Nothing.
            System.Diagnostics.Process.Start(downloaderFilename, UpdateInfo.Url)
        Else
            MessageBox.Show("Cannot download update because the downloader utility is not installed.", "Operation Canceled", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Public Shared Function RunUpdateIfAvailable(ByVal SerialNumber As String, ByVal ProductId As String, ByVal Version As String) As Server_Updates.UpdateResult
        Dim uri As Server_Updates.UpdateResult = GetUpdateInfo(True, SerialNumber, ProductId, Version)
        ' AndAlso keeps Available from being read on a failed lookup.
        If uri IsNot Nothing AndAlso uri.Available Then
            LaunchDownload(uri)
        End If
        ' The result is returned even when nothing was launched, so callers can inspect it.
        Return uri
    End Function

End Class
