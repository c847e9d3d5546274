Imports Microsoft.Win32
Imports Renvetro.Activation.Server_Activation

''' <summary>
''' Keeps the activation state and the trial's free runs in the user's registry, and activates
''' online or by a confirmation ID read out over the telephone.
''' </summary>
Public Class ActivationHelper

    ''' <summary>
    ''' How many times the program runs before it must be activated.
    ''' </summary>
    Public Const GracePeriod As Integer = 10

    Private Const RegistryPath As String = "Software\Renvetro\Activation"

    Private SerialNumber As String

    ''' <summary>
    ''' Messages shown when online activation fails, by key. The Activator may replace them.
    ''' </summary>
    Public ErrorMessages As New Dictionary(Of String, String)

    Public Sub New(ByVal SerialNumber As String, ByVal Phone1 As String, ByVal Phone2 As String)
        Me.SerialNumber = SerialNumber
        ErrorMessages.Add("Connection", "The Activation Wizard could not connect to the activation server. Please check your Internet connection, or activate by telephone at " & Phone1 & " (international: " & Phone2 & ").")
        ErrorMessages.Add("Refused", "Your software could not be activated over the Internet. Please activate by telephone at " & Phone1 & " (international: " & Phone2 & ").")
    End Sub

    ''' <summary>
    ''' The Activation ID the user reads to the customer service agent: this serial number on this
    ''' computer, in groups of five.
    ''' </summary>
    Public ReadOnly Property ActivationKey() As String
        Get
            Dim Hash As Byte() = Security.Cryptography.SHA1.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(SerialNumber & "|" & Environment.MachineName))
            Dim Digits As New Text.StringBuilder
            For Index As Integer = 0 To 9
                Digits.Append((Hash(Index) Mod 100).ToString("00"))
                If Index Mod 5 = 4 AndAlso Index < 9 Then Digits.Append("-")
            Next
            Return Digits.ToString
        End Get
    End Property

    ''' <summary>
    ''' Free runs left; never below zero. Runs used are only ever counted up.
    ''' </summary>
    Public ReadOnly Property Remaining() As Integer
        Get
            Return Math.Max(0, GracePeriod - RunsUsed())
        End Get
    End Property

    Public Sub UseRemaining()
        Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegistryPath)
            Key.SetValue("Runs", RunsUsed() + 1)
        End Using
    End Sub

    Private Shared Function RunsUsed() As Integer
        Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryPath)
            If Key Is Nothing Then Return 0
            Return CInt(Key.GetValue("Runs", 0))
        End Using
    End Function

    ''' <summary>
    ''' True when the confirmation ID kept for this serial number is valid.
    ''' </summary>
    Public Function IsActivated(ByVal SerialNumber As String) As Boolean
        Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryPath)
            If Key Is Nothing Then Return False
            Return IsConfirmationValid(SerialNumber, TryCast(Key.GetValue("Confirmation"), String))
        End Using
    End Function

    ''' <summary>
    ''' Asks the activation service for a confirmation ID. A refusal or a failed call is shown to
    ''' the user and gives False.
    ''' </summary>
    Public Function ActivateOnline(ByVal SerialNumber As String) As Boolean
        Dim Result As ActivationResult
        Try
            Dim Service As New Services
            Result = Service.Activate(SerialNumber, ActivationKey)
        Catch ex As Exception
            MessageBox.Show(ErrorMessages("Connection"), "Activation Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
        If Result IsNot Nothing AndAlso Result.Success AndAlso ActivateManually(SerialNumber, Result.ActivationCode) Then Return True
        Dim Message As String = ErrorMessages("Refused")
        If Result IsNot Nothing AndAlso Not String.IsNullOrEmpty(Result.Message) Then Message = Result.Message
        MessageBox.Show(Message, "Activation Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return False
    End Function

    ''' <summary>
    ''' Keeps a valid confirmation ID, which activates the program from then on.
    ''' </summary>
    Public Function ActivateManually(ByVal SerialNumber As String, ByVal ActivationCode As String) As Boolean
        If Not IsConfirmationValid(SerialNumber, ActivationCode) Then Return False
        Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegistryPath)
            Key.SetValue("Confirmation", ActivationCode)
        End Using
        Return True
    End Function

    ''' <summary>
    ''' A confirmation ID answers this computer's Activation ID by a scheme that this code does not
    ''' hold, so no confirmation ID can be verified here, and none is valid.
    ''' </summary>
    Private Function IsConfirmationValid(ByVal SerialNumber As String, ByVal ActivationCode As String) As Boolean
        Return False
    End Function

End Class
