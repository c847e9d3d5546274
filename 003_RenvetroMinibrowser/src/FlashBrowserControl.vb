' WebBrowser subclass that lets through only navigations started by LoadUrl. A flag set in LoadUrl
' and cleared in Navigated tells the Navigating handler which requests to allow. Any other request
' is cancelled. Absolute http/https targets are opened by the shell instead.
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms

Public Class FlashBrowserControl
    Inherits WebBrowser

    Private LoadingUrl As Boolean = False

    Public Sub LoadUrl(ByVal Url As String)
        ' Set before navigating so the Navigating event raised by this call passes. Until
        ' Navigated fires, other navigations pass too.
        LoadingUrl = True
        MyBase.Navigate(Url)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Block mouse button and activation messages
        Select Case m.Msg
            Case &H201, &H204, &H207, &H21
                ' These messages get default window handling only, bypassing the browser's own
                ' processing.
                MyBase.DefWndProc(m)
                Return
        End Select
        MyBase.WndProc(m)
    End Sub

    Private Sub FlashBrowserControl_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles Me.Navigated
        LoadingUrl = False
    End Sub

    Private Sub FlashBrowserControl_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles Me.Navigating
        If Not LoadingUrl Then
            If e.Url IsNot Nothing AndAlso e.Url.IsAbsoluteUri AndAlso _
               (e.Url.Scheme = Uri.UriSchemeHttp OrElse e.Url.Scheme = Uri.UriSchemeHttps) Then
                ' Other schemes, and relative URIs, are just cancelled.
                System.Diagnostics.Process.Start(e.Url.AbsoluteUri)
            End If
            e.Cancel = True
        End If
    End Sub

End Class
