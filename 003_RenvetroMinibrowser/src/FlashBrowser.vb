' Shows a single Flash resource in a modal FlashBrowserWindow. Unlike Browser, it tests LocalPath
' as a file rather than a directory and ignores ResourceId. It falls back to RemotePath unchanged
' when that file is missing. The parent and dispose handling matches Browser.Go.
Imports Renvetro.Core.AppResources


Public Class FlashBrowser
    Implements IAppResources

    Public Text As String
    Public Icon As System.Drawing.Icon
    Public LocalPath As String
    Public RemotePath As String
    Public Width As Integer = 750
    Public Height As Integer = 600

    Public Sub Go(ByVal Parent As Object, Optional ByVal ResourceId As String = Nothing) Implements IAppResources.Go
        Dim wnd As FlashBrowserWindow
        Dim parentWnd As IWin32Window

        ' Create the browser window
        wnd = New FlashBrowserWindow

        ' Set window size
        wnd.Height = Height
        wnd.Width = Width

        ' Set icon
        If Icon IsNot Nothing Then wnd.Icon = Icon

        ' Set caption
        If Text IsNot Nothing Then wnd.Text = Text

        ' Navigate to flash file
        If My.Computer.FileSystem.FileExists(LocalPath) Then
            ' LoadUrl marks this navigation as allowed, so the control does not cancel it.
            wnd.FlashBrowser1.LoadUrl(LocalPath)
        Else
            wnd.FlashBrowser1.LoadUrl(RemotePath)
        End If

        If TypeOf Parent Is IWin32Window Then
            parentWnd = CType(Parent, IWin32Window)
        Else
            parentWnd = Nothing
        End If
        wnd.ShowDialog(parentWnd)
        wnd.Dispose()
    End Sub

End Class
