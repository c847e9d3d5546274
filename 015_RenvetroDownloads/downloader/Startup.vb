''' <summary>
''' Passes the first command-line argument to a new download window; with no arguments the program
''' ends without showing anything.
''' </summary>
Module Startup

    <STAThread()> _
    Public Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        If args.Length > 0 Then
            Dim window As New Renvetro.Downloads.DownloadWindow()
            window.DownloadAndShow(args(0))
        End If
    End Sub

End Module
