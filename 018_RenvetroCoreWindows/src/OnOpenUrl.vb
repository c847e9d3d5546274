' Opens a web page when its event fires. The redirect web service is asked for a destination for
' Url and SerialNumber, and its answer is used only if it is an absolute http or https address.
' The #SerialNumber# token is then filled in and the result handed to the shell. Any failure along
' the way, including SOAP faults from the service, is reported to the user by ShowWebException,
' which is Friend and Shared so other code in the assembly can reuse it.
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Renvetro.Core.Windows.Server_Redirect

Public Class OnOpenUrl
    Implements Events.IEventHandler(Of EventArgs)

    Public Url As String
    Public SerialNumber As String

    Public Sub HandleEvent(ByVal Sender As Object, ByVal e As EventArgs) Implements Events.IEventHandler(Of EventArgs).HandleEvent
        Try
            Dim dest As String

            Dim services As New Server_Redirect.Services
            dest = services.GetUrl(Url, SerialNumber)

            ' An empty answer, a relative path or a non-web scheme such as ftp all fall back to
            ' the configured Url, which is not itself checked.
            If String.IsNullOrEmpty(dest) OrElse Not IsWebUrl(dest) Then
                dest = Url
            End If

            'substitute parameters
            dest = dest.Replace("#SerialNumber#", SerialNumber)

            Process.Start(dest)
        Catch ex As Exception
            ShowWebException(ex)
        End Try
    End Sub

    Private Shared Function IsWebUrl(ByVal value As String) As Boolean
        Dim parsed As Uri = Nothing
        Return Uri.TryCreate(value, UriKind.Absolute, parsed) AndAlso _
            (parsed.Scheme = Uri.UriSchemeHttp OrElse parsed.Scheme = Uri.UriSchemeHttps)
    End Function

    Friend Shared Sub ShowWebException(ByVal e As Exception)
        If TypeOf e Is SoapException Then
            With CType(e, SoapException)
                ' Only a client fault whose detail holds an Error/ErrorMessage node shows the
                ' server's own text. Other client faults show the exception message, and every
                ' other fault code gets a generic notice.
                Select Case .Code
                    Case SoapException.ClientFaultCode
                        If .Detail IsNot Nothing Then
                            Dim el As Xml.XmlNode = .Detail.SelectSingleNode("Error/ErrorMessage")
                            If el IsNot Nothing Then
                                MessageBox.Show(el.InnerText, "Invalid request to web server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Sub
                            End If
                        End If

                        MessageBox.Show(.Message, "Invalid request to web server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Case Else
                        MessageBox.Show("An error occurred while trying to process your request. Please try again later.", "Invalid request to web server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Select
           End With
        Else
            MessageBox.Show("An error occurred while trying to communicate with the web server. Please make sure you have a working internet connection before trying again." + ControlChars.NewLine + ControlChars.NewLine + "Details: " & e.Message, "Error connecting to web server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

End Class
