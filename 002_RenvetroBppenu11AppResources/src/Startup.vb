' Starts the browser application by making sure a serial number is present, asking for one if it
' is missing. It then picks an academic or commercial home page from the product code. The local
' copy of that page is preferred when it exists, with the remote one as fallback. Finally it sizes
' and shows the window and runs the message loop.
Imports System.ComponentModel
Imports System.IO
Imports Office2007Renderer
Imports Renvetro.Editions
Imports Renvetro.Minibrowser

Module Startup

    Const RemotePath As String = "http://resources.example/bppenu11/Resources"
    Const Home_Academic As String = "default_academic.htm"
    Const Home_Commercial As String = "default.htm"
    Dim LocalPath As String = Path.Combine(My.Application.Info.DirectoryPath, "Resources")

    <STAThread()> _
    Public Sub Main()
        Application.EnableVisualStyles()
        ToolStripManager.Renderer = New Office2007Renderer.Office2007Renderer

        Dim browserWin As New BrowserWindow

        Const regKey As String = "BPSTUS11,BPPRUS11,BPSTAC11,BPPRAC11"
        Dim allowable As New List(Of String)(regKey.Split(New String() {","}, StringSplitOptions.None))
        Dim serialHelper As New SerialHelper(AddressOf allowable.Contains, "bppenu11")

        If Not (serialHelper.SerialExists()) Then
            Dim ce As New CancelEventArgs()
            serialHelper.OnAcquireSerialNumber(browserWin, ce)
            ' If the user cancels the serial prompt, the program exits without ever showing the
            ' window.
            If ce.Cancel Then Return
        End If

        ' Characters 4–5 of the product code pick the edition, so BPSTAC11 gives "AC" (academic)
        ' and BPPRUS11 gives "US" (commercial).
        Dim IsAcademic As Boolean = (serialHelper.GetProductCode().Substring(4, 2).ToUpper = "AC")

        Dim localhome As String = Nothing
        Dim remotehome As String = Nothing
        If IsAcademic Then
            localhome = Path.Combine(LocalPath, Home_Academic)
            remotehome = RemotePath & "/" & Home_Academic
        Else
            localhome = Path.Combine(LocalPath, Home_Commercial)
            remotehome = RemotePath & "/" & Home_Commercial
        End If
        If My.Computer.FileSystem.FileExists(localhome) Then
            browserWin.Minibrowser.HomeUrl = localhome
        Else
            browserWin.Minibrowser.HomeUrl = remotehome
        End If
        browserWin.SerialNumber = serialHelper.GetSerial(False)
        browserWin.Width = 750
        browserWin.Height = 600
        ' HomeUrl is set above, before this call navigates to it.
        browserWin.Minibrowser.OnHome()
        Application.Run(browserWin)
    End Sub

End Module
