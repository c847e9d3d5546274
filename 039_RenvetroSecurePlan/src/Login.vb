' Shows a modal sign-in dialog and reports whether the user logged in or exited. The caller must
' set Communicator before the Login button is used; HelpSystem, SerialNumber and Tos go to the
' help topic and to the Signup form. Popup returns the outcome held in Value, which only a
' successful login changes. The remember option stores the encrypted e-mail and password in
' settings as Base64 text. Me_Load restores them, and unchecking the box erases them.
Imports Renvetro.Core.SecurePlan
Imports Renvetro.Core.HelpSystem

Public Class Login
    Public SerialNumber As String
    Public Communicator As Communicator
    Public HelpSystem As IHelpSystem
    Public Tos As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub ShowHelp()
        Me.HelpSystem.ShowTopic("SecurePlan_Wizard", Me)
    End Sub

    Private Sub Me_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        ShowHelp()
    End Sub
    Private Sub Me_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHelp()
    End Sub

    Public Enum Values
        LoggedIn
        [Exit]
    End Enum
    ''' <summary>
    ''' Starts as Exit, so closing the window any other way than a successful login reports Exit.
    ''' </summary>
    Private Value As Values = Values.Exit

    ''' <summary>
    ''' Blocks until the dialog closes, then returns whatever the button handlers left in Value.
    ''' </summary>
    Public Function Popup() As Values
        ShowDialog()
        Return Me.Value
    End Function

    Private Sub ForgotLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ForgotLink.LinkClicked
        System.Diagnostics.Process.Start("http://account.example/AppFeatures/Secureplan_ForgotPassword.aspx")
    End Sub

    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Value = Values.Exit
        Me.Close()
    End Sub

    Private Sub LoginButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoginButton.Click
        ' If login fails, Value stays unchanged and the form stays open so the user can retry.
        If Communicator.Login(Email.Text, Password.Text) Then
            Value = Values.LoggedIn

            If RememberCheck.Checked Then
                My.Settings.RememberPassword = True
                ' The encrypted bytes are Base64-encoded because the settings hold strings.
                ' Me_Load reverses this: decode first, then decrypt.
                My.Settings.Password = Convert.ToBase64String(Cryptor.EncryptSecret(Password.Text))
                My.Settings.Email = Convert.ToBase64String(Cryptor.EncryptSecret(Email.Text))
                My.Settings.Save()
            End If

            Me.Close()
        End If

    End Sub

    Private Sub SingupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SingupButton.Click
        ' Signup gets the same shared objects, and its result is not read. The login dialog stays
        ' open afterwards.
        Using form As New Signup
            form.HelpSystem = HelpSystem
            form.SerialNumber = SerialNumber
            form.Communicator = Communicator
            form.Tos = Tos
            form.ShowDialog()
        End Using
    End Sub

    Private Sub Me_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        ' Sizes are relative to the form font. If that font is 9 points, each label becomes 13
        ' points.
        FontBump(Label1, 4)
        FontBump(Label2, 4)
        FontBump(Label3, 4)
        FontBump(Label4, 4)
    End Sub
    Private Shared Function GetFont(ByVal Font As System.Drawing.Font, ByVal SizeOffset As Integer, Optional ByVal Style As System.Drawing.FontStyle = Drawing.FontStyle.Regular) As System.Drawing.Font
        Try
            Return New System.Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch e As System.ArgumentException
            Return New System.Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function
    Private Sub FontBump(ByVal Control As System.Windows.Forms.Control, ByVal Size As Integer)
        Control.Font = GetFont(MyBase.Font, Size, Drawing.FontStyle.Regular)
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Assigning the font raises FontChanged, which resizes the labels.
        Me.Font = System.Drawing.SystemFonts.IconTitleFont
        If My.Settings.RememberPassword Then
            RememberCheck.Checked = True
            ' Only values written by LoginButton_Click can be decoded and decrypted here.
            Password.Text = Cryptor.DecryptSecret(Convert.FromBase64String(My.Settings.Password))
            Email.Text = Cryptor.DecryptSecret(Convert.FromBase64String(My.Settings.Email))
        End If
    End Sub


    Private Sub RememberCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RememberCheck.CheckedChanged
        ' Only unchecking clears the stored credentials. Checking the box saves nothing until a
        ' successful login, so the Checked = True in Me_Load leaves them intact.
        If Not RememberCheck.Checked Then
            My.Settings.RememberPassword = False
            My.Settings.Password = ""
            My.Settings.Email = ""
            My.Settings.Save()
        End If
    End Sub
End Class
