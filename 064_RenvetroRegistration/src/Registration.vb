Imports System.Web.Services.Protocols
Imports System.Xml
Imports Renvetro.Wizard

''' <summary>
''' Shows the registration wizard, which sends the user's details to the registration service.
''' </summary>
Public Class Registration
    Implements Renvetro.Core.Registration.IRegistration

    Public SerialNumber As String

    Public Sub Go(ByVal Parent As Object) Implements Renvetro.Core.Registration.IRegistration.Go
        Dim Form As New RegistrationForm
        Form.SerialNumber = SerialNumber
        Dim Steps As New SimpleWizardSteps
        Steps.Add(Form)
        Using Window As New WizardForm
            Window.Text = "Registration Wizard"
            Window.ShowProgress = False
            Window.ShowWizard(Steps, Parent)
        End Using
    End Sub

    ''' <summary>
    ''' Client faults show the service's own message; other faults and connection errors a general
    ''' one.
    ''' </summary>
    Friend Shared Sub ShowWebException(ByVal e As Exception)
        If TypeOf e Is SoapException Then
            Dim SoapEx As SoapException = CType(e, SoapException)
            If SoapEx.Code = SoapException.ClientFaultCode Then
                Dim ErrorElement As XmlNode = Nothing
                If SoapEx.Detail IsNot Nothing Then ErrorElement = SoapEx.Detail.SelectSingleNode("Error/ErrorMessage")
                If ErrorElement IsNot Nothing Then
                    MessageBox.Show(ErrorElement.InnerText, "Invalid request to web server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show(SoapEx.Message, "Invalid request to web server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("An error occurred while trying to process your request. Please try again later.", _
                    "Invalid request to web server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Else
            MessageBox.Show("An error occurred while trying to communicate with the web server. " & _
                "Please make sure you have a working internet connection before trying again." & vbCrLf & vbCrLf & _
                "Details: " & e.Message, "Error connecting to web server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

End Class
