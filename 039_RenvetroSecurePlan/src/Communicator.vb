Imports System.Web.Services.Protocols
Imports Renvetro.SecurePlan.Server_Secureplan

''' <summary>
''' Talks to the SecurePlan web service for the login, sign-up and upload windows: keeps the
''' session the service hands out and shows the service's reason when a call is refused.
''' </summary>
Public Class Communicator

    Private ReadOnly Service As New Services
    Private Session As SecureSession

    Private ReadOnly Property ClientVersion() As String
        Get
            Return My.Application.Info.Version.ToString()
        End Get
    End Property

    ''' <summary>
    ''' The session is asked for once, on the first call that needs one.
    ''' </summary>
    Private Function GetSession() As SecureSession
        If Session Is Nothing Then
            Dim Answer As Response = Service.GetSession(Guid.NewGuid().ToByteArray(), ClientVersion)
            If Not Answer.Success Then Throw New ApplicationException(Answer.Reason)
            Session = Answer.SecureSession
        End If
        Return Session
    End Function

    ''' <summary>
    ''' Keeps the session a successful answer brings; a refusal is shown with its reason.
    ''' </summary>
    Private Function Accept(ByVal Answer As Response) As Boolean
        If Answer.Success Then
            If Answer.SecureSession IsNot Nothing Then Session = Answer.SecureSession
        Else
            MessageBox.Show(Answer.Reason, "SecurePlan", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Return Answer.Success
    End Function

    Public Function Login(ByVal Email As String, ByVal Password As String) As Boolean
        Try
            Return Accept(Service.Login(GetSession(), Email, Password, ClientVersion))
        Catch ex As Exception
            ShowException(ex)
            Return False
        End Try
    End Function

    Public Function CreateAccount(ByVal Email As String, ByVal Password As String, ByVal ConfirmPassword As String, ByVal SerialNumber As String, ByVal Agree As Boolean) As Boolean
        Try
            Return Accept(Service.CreateAccount(GetSession(), Email, Password, ConfirmPassword, SerialNumber, Agree, ClientVersion))
        Catch ex As Exception
            ShowException(ex)
            Return False
        End Try
    End Function

    Public Function CanUpload(ByVal FileSizes() As Integer) As Boolean
        Try
            Return Accept(Service.CanUpload(GetSession(), ClientVersion, FileSizes))
        Catch ex As Exception
            ShowException(ex)
            Return False
        End Try
    End Function

    Public Function PlanExists(ByVal Filename As String) As Boolean
        Return Service.PlanExists(GetSession(), Filename, ClientVersion)
    End Function

    Public Function Upload(ByVal Filename As String, ByVal Files() As UploadFile) As Boolean
        Try
            Return Accept(Service.Upload(GetSession(), ClientVersion, Filename, Files))
        Catch ex As Exception
            ShowException(ex)
            Return False
        End Try
    End Function

    Public Function ViewURL() As String
        Return Service.ViewURL(GetSession(), ClientVersion)
    End Function

    ''' <summary>
    ''' A fault from the service shows its own message; a connection failure a general one.
    ''' </summary>
    Friend Shared Sub ShowException(ByVal e As Exception)
        If TypeOf e Is SoapException Then
            MessageBox.Show(e.Message, "SecurePlan", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            MessageBox.Show("An error occurred while trying to communicate with the web server. " & _
                "Please make sure you have a working internet connection before trying again." & vbCrLf & vbCrLf & _
                "Details: " & e.Message, "Error connecting to web server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

End Class
