' Modal serial-number dialog behind IUpgrader: Go stores the serial helper, shows the form and
' returns True only when the unlock button closed it with OK after the helper accepted and saved
' the number. The upgrade link forwards to LinkAction, and both help triggers open HelpId through
' HelpSystem, so those fields must be set before they are used. Loading sets the form font, which
' in turn resizes the heading labels.
Imports Renvetro.Core
Imports Renvetro.Core.HelpSystem
Imports Renvetro.Events
Imports IO = System.IO
Imports System.ComponentModel


Public Class UpgradeWindow
    Implements IUpgrader


    Public Property LinkText() As String
        Get
            Return UpgradeLink.Text
        End Get
        Set(value As String)
            UpgradeLink.Text = value
        End Set
    End Property


    Public SerialHelper As ISerialNumber
    Public LinkAction As IEventHandler(Of EventArgs)

    Public HelpSystem As IHelpSystem


    Private Sub ButtonUnlock_Click(sender As Object, e As EventArgs) Handles ButtonUnlock.Click
        Dim SerialNumber As String = SerialNumberInput1.SerialNumber

        ' Validation and saving both use the unformatted serial number, not the formatted display
        ' text.
        If SerialHelper.IsSerialNumberValid(SerialNumberInput1.UnformattedSerialNumber) Then
            SerialHelper.SaveSerialNumber(SerialNumberInput1.UnformattedSerialNumber)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show("The serial number you've entered is not valid. Please make sure you've entered it correctly", "Serial Number Invalid", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub UpgradeLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles UpgradeLink.LinkClicked
        LinkAction.HandleEvent(Me, EventArgs.Empty)
    End Sub

    Public Function Go(SerialHelper As ISerialNumber) As Boolean Implements IUpgrader.Go
        Me.SerialHelper = SerialHelper

        Dim result As DialogResult = ShowDialog()
        ' ShowDialog only hides the form on close, so it is disposed here, and the window cannot
        ' be shown again after Go returns.
        Dispose()
        Return result = System.Windows.Forms.DialogResult.OK
    End Function

    Private Sub UpgradeWindow_FontChanged(sender As Object, e As EventArgs) Handles Me.FontChanged
        ' The heading labels stay 4 points above the form font, so an 11 pt form font gives 15 pt
        ' labels.
        Label1.Font = GetFont(Font, 4)
        Label3.Font = Label1.Font
    End Sub

    Private Shared Function GetFont(ByVal Font As Drawing.Font, ByVal SizeOffset As Integer, _
        Optional ByVal Style As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular) As Drawing.Font
        ' If the family cannot render the requested style, the constructor throws
        ' ArgumentException and the source font's own style is used instead.
        Try
            Return New Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As ArgumentException
            Return New Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try

    End Function


    Public HelpId As String = "Upgrade_Wizard"


    Private Sub UpgradeWindow_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        ShowHelp()
        ' Cancelling keeps the form out of context help mode once the topic has been shown.
        e.Cancel = True
    End Sub

    Private Sub UpgradeWindow_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        ShowHelp()
        hlpevent.Handled = True
    End Sub
    Private Sub ShowHelp()
        HelpSystem.ShowTopic(HelpId, Me)
    End Sub

    Private Sub UpgradeWindow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Font = GetFont(System.Drawing.SystemFonts.IconTitleFont, 2)
    End Sub

End Class
