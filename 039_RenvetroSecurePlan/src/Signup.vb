' Windows Forms signup form that shows the terms of service in an HTML viewer and creates an
' account through the shared Communicator. The caller must set HelpSystem, SerialNumber and
' Communicator before the form is used, because the help and account handlers call them directly.
' On load the form takes the system icon title font, which raises FontChanged and enlarges five
' labels relative to the form font. The create button is enabled only while the agreement box is
' checked.
Imports Renvetro.Core.HelpSystem

Public Class Signup

#Region "Declarations"

    ' Help support
    Public HelpSystem As IHelpSystem

    ' Settings
    Public SerialNumber As String

    ' Communicator
    Public Communicator As Communicator

#End Region

#Region "Help support"

    ''' <summary>
    ''' Display the help topic associated with this form.
    ''' </summary>
    Private Sub ShowHelp()
        HelpSystem.ShowTopic("SecurePlan_Wizard", Me)
    End Sub

    ''' <summary>
    ''' Event handler for when the help button is clicked
    ''' </summary>
    Private Sub Me_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        ShowHelp()
    End Sub

    ''' <summary>
    ''' Event handler for when the user hits F1.
    ''' </summary>
    Private Sub Me_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHelp()
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Tos reads and writes the HTML shown in the terms viewer, so setting it replaces the
    ''' displayed terms.
    ''' </summary>
    Public Property Tos() As String
        Get
            Return TermsHtmlViewIE.Html
        End Get
        Set(ByVal value As String)
            TermsHtmlViewIE.Html = value
        End Set
    End Property

#End Region

#Region "Buttons"

    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Me.Close()
    End Sub

    Private Sub CreateAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateAccount.Click
        ' CreateAccount receives both password entries and the agreement flag. The form acts only
        ' on a True result, closing itself and clearing both password boxes.
        If Communicator.CreateAccount(Me.Email.Text, Me.Password1.Text, Me.Password2.Text, Me.SerialNumber, Me.AgreeCheckbox.Checked) Then
            Me.Close()
            Me.Password1.Text = ""
            Me.Password2.Text = ""
            Me.Password1.Focus()
        End If
    End Sub
#End Region

#Region "Font Bump"

    Private Sub Me_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        FontBump(Me.Label1, 4)
        FontBump(Me.Label2, 4)
        FontBump(Me.Label3, 4)
        FontBump(Me.Label4, 4)
        FontBump(Me.Label5, 4)
    End Sub

    ''' <summary>
    ''' The requested style is tried first. If the font family rejects it with ArgumentException,
    ''' the font is rebuilt with the base font's own style. For example, an 8.25-point base with
    ''' offset 4 gives 12.25 points.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Drawing.Font, ByVal SizeOffset As Integer, Optional ByVal Style As Drawing.FontStyle = Drawing.FontStyle.Regular) As Font
        Try
            Return New System.Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch e As System.ArgumentException
            Return New System.Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function

    Private Sub FontBump(ByVal Control As Control, ByVal Size As Integer)
        Control.Font = GetFont(Me.Font, Size, FontStyle.Regular)
    End Sub

#End Region

    ''' <summary>
    ''' Allows account creation only while the terms are agreed to.
    ''' </summary>
    Private Sub AgreeCheckbox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgreeCheckbox.CheckedChanged
        CreateAccount.Enabled = AgreeCheckbox.Checked
    End Sub

    Private Sub PrintButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintButton.Click
        TermsHtmlViewIE.Print()
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Font = SystemFonts.IconTitleFont
    End Sub
End Class
