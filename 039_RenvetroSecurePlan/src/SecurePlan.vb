Imports System.IO
Imports Renvetro.Core.HelpSystem
Imports Renvetro.SecurePlan.Server_Secureplan

''' <summary>
''' File > Send To > SecurePlan: logs the user in (or signs them up) and uploads the current plan
''' under Filename.
''' </summary>
Public Class SecurePlan
    Implements Renvetro.Core.SecurePlan.ISecurePlan

    ''' <summary>
    ''' SerialNumber, HelpSystem and Tos are passed to the Login form in Go, so set them before Go
    ''' is called.
    ''' </summary>
    Public SerialNumber As String
    Public HelpSystem As IHelpSystem
    Public Tos As String

    Private _Document As Renvetro.Document.IDocument
    Private _Filename As String

    Public Property Document() As Renvetro.Document.IDocument Implements Renvetro.Core.SecurePlan.ISecurePlan.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As Renvetro.Document.IDocument)
            _Document = value
        End Set
    End Property

    Public Property Filename() As String Implements Renvetro.Core.SecurePlan.ISecurePlan.Filename
        Get
            Return _Filename
        End Get
        Set(ByVal value As String)
            _Filename = value
        End Set
    End Property

    Public Sub Go(ByVal Parent As Object) Implements Renvetro.Core.SecurePlan.ISecurePlan.Go
        ' One Communicator serves both the login form and Upload, so the upload goes through the
        ' same instance the user logged in with.
        Dim Communicator As New Communicator
        Using Form As New Login
            Form.SerialNumber = SerialNumber
            Form.Communicator = Communicator
            Form.HelpSystem = HelpSystem
            Form.Tos = Tos
            ' Any result other than LoggedIn ends here without uploading; Using disposes the form
            ' on either path.
            If Form.Popup() <> Login.Values.LoggedIn Then Return
        End Using
        Upload(Communicator)
    End Sub

    ''' <summary>
    ''' The plan goes up as one file, saved the way it is saved to disk.
    ''' </summary>
    Private Sub Upload(ByVal Communicator As Communicator)
        Dim Bytes() As Byte
        Using Stream As New MemoryStream
            ' Document must be set before Go; the whole plan is written to memory so its size is
            ' known before anything is sent.
            Document.Save(Stream)
            Bytes = Stream.ToArray()
        End Using
        ' CanUpload takes the size of each file to send, here one; a False result stops the
        ' upload.
        If Not Communicator.CanUpload(New Integer() {Bytes.Length}) Then Return
        Try
            ' Only an existing plan brings up the question, and any answer but Yes cancels; a
            ' failing existence check is shown and also cancels.
            If Communicator.PlanExists(Filename) AndAlso _
                MessageBox.Show("A plan named " & Filename & " is already on SecurePlan. Do you want to replace it?", "SecurePlan", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        Catch ex As Exception
            Communicator.ShowException(ex)
            Return
        End Try
        Dim File As New UploadFile
        ' The key is Filename, the same name the existence check used.
        File.Key = Filename
        File.Bytes = Bytes
        ' A False result skips the offer to view the plans.
        If Not Communicator.Upload(Filename, New UploadFile() {File}) Then Return
        If MessageBox.Show("Your plan has been uploaded. Do you want to view your plans now?", "SecurePlan", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
            Try
                Process.Start(Communicator.ViewURL())
            Catch ex As Exception
                Communicator.ShowException(ex)
            End Try
        End If
    End Sub

End Class
