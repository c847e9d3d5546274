' Opens a configured page or resource either from a local folder or from a remote base URL.
' Browser holds the settings in public fields. Its Go method chooses local paths when the
' LocalPath directory exists and remote URLs otherwise. Go hands .mp3 resources to the shell and
' shows everything else in a modal BrowserWindow. BrowserWindow copies its properties into the
' Minibrowser control, so HomeUrl and the options must be set before navigating.
Imports Renvetro.Core.AppResources

Public Class Browser
    Implements IAppResources

    Public Text As String
    Public Icon As System.Drawing.Icon
    Public InterceptLinks As Boolean = True
    Public ShowToolbar As Boolean = True
    Public LocalPath As String
    Public RemotePath As String
    Public HomePage As String
    Public Width As Integer = 750
    Public Height As Integer = 600
    Public SerialNumber As String

    Public Sub Go(ByVal Parent As Object, Optional ByVal ResourceId As String = Nothing) Implements IAppResources.Go
        Dim wnd As BrowserWindow
        Dim resource As String = String.Empty
        Dim parentWnd As IWin32Window

        ' Determine if using local or remote resources and build resource path
        If My.Computer.FileSystem.DirectoryExists(LocalPath) Then
            If ResourceId IsNot Nothing Then resource = System.IO.Path.Combine(LocalPath, ResourceId)
        Else
            If RemotePath.EndsWith("/") Then RemotePath = RemotePath.Substring(0, RemotePath.Length - 1)
            If ResourceId IsNot Nothing Then resource = RemotePath & "/" & ResourceId
        End If

        ' With no ResourceId, resource stays empty and its extension is "", so the home page path
        ' is taken. ToLower lets "Song.MP3" match ".mp3".
        Select Case System.IO.Path.GetExtension(resource).ToLower()
            Case ".mp3"
                ' The shell opens the file with its associated program, and no window is created.
                System.Diagnostics.Process.Start(resource)

            Case Else
                ' Create the browser window
                wnd = New BrowserWindow

                ' Read home page
                If My.Computer.FileSystem.DirectoryExists(LocalPath) Then
                    wnd.HomeUrl = System.IO.Path.Combine(LocalPath, HomePage)
                Else
                    ' RemotePath was already trimmed above, because the same directory test chose
                    ' that branch.
                    wnd.HomeUrl = RemotePath & "/" & HomePage
                End If

                ' Set window size
                wnd.Height = Height
                wnd.Width = Width

                ' Set icon
                If Icon IsNot Nothing Then wnd.Icon = Icon

                ' Set caption
                If Text IsNot Nothing Then wnd.Text = Text

                ' Set serial number and options
                wnd.SerialNumber = SerialNumber
                wnd.ShowToolbar = ShowToolbar
                wnd.InterceptLinks = InterceptLinks

                ' Navigate to resource if specified
                If ResourceId Is Nothing Then
                    ' OnHome relies on HomeUrl having been assigned above.
                    wnd.OnHome()
                Else
                    wnd.Navigate(resource)
                End If

                ' Anything that is not a window, including Nothing, leaves the dialog without an
                ' owner.
                If TypeOf Parent Is IWin32Window Then
                    parentWnd = CType(Parent, IWin32Window)
                Else
                    parentWnd = Nothing
                End If
                wnd.ShowDialog(parentWnd)
                ' ShowDialog returns only after the window closes. A form shown modally is not
                ' disposed on close, so it is released here.
                wnd.Dispose()
        End Select
    End Sub

End Class

''' <summary>
''' Thin form wrapper: each property and method forwards to the Minibrowser control.
''' </summary>
Public Class BrowserWindow

    Public Property SerialNumber() As String
        Get
            Return Minibrowser.SerialNumber
        End Get
        Set(ByVal value As String)
            Minibrowser.SerialNumber = value
        End Set
    End Property

    Public Property InterceptLinks() As Boolean
        Get
            Return Minibrowser.InterceptLinks
        End Get
        Set(ByVal value As Boolean)
            Minibrowser.InterceptLinks = value
        End Set
    End Property

    Public Property ShowToolbar() As Boolean
        Get
            Return Minibrowser.ShowToolbar
        End Get
        Set(ByVal value As Boolean)
            Minibrowser.ShowToolbar = value
        End Set
    End Property

    Public Property HomeUrl() As String
        Get
            Return Minibrowser.HomeUrl
        End Get
        Set(ByVal value As String)
            Minibrowser.HomeUrl = value
        End Set
    End Property

    Public Sub Navigate(ByVal Url As String)
        ' Goes through the control's LoadResource rather than WebBrowser navigation.
        Minibrowser.LoadResource(Url)
    End Sub

    Public Sub OnHome()
        Minibrowser.OnHome()
    End Sub

End Class
