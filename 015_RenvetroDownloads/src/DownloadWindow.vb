Imports System.IO
Imports System.Net

Public Class DownloadWindow
    ''' <summary>
    ''' Backing field for Title; the setter also copies the value into the form's caption.
    ''' </summary>
    Private _Title As String

    ''' <summary>
    ''' Gets and sets the form's icon.
    ''' </summary>
    ''' <remarks>Sets the form and NotifyIcon icons. The default icon assignment
    ''' can be handled and overridden from the form designer</remarks>
    Public Property MainIcon() As Icon
        Get
            Return Icon
        End Get
        Set(ByVal value As Icon)
            ' The tray icon and form icon are kept identical because InstallDownload and
            ' BlinkerTimer_Tick restore the tray icon from the form's Icon.
            NotifyIcon.Icon = value
            Icon = value
        End Set
    End Property

    ''' <summary>
    ''' gets and sets the title for the form 
    ''' </summary>
    ''' <remarks>Sets the form's title string. The building of the string
    ''' and assignment of the default title can be handled and overridden from the form
    ''' designer</remarks>
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
            Text = _Title
        End Set
    End Property


    ''' <summary>
    ''' Because the field is WithEvents, assigning a new instance in Download rewires the Handles
    ''' handlers below to that instance.
    ''' </summary>
    Private WithEvents WebClient As New WebClient()

    Private DownloadedFile As String
    ''' <summary>
    ''' True while the tray icon shows the form icon, false while it shows the information icon;
    ''' BlinkerTimer_Tick flips it on each tick.
    ''' </summary>
    Private IconNormal As Boolean = True
    Private DownloadStartTime As DateTime
    Private DownloadUrl As String
    ''' <summary>
    ''' FormClosing lets a user close go through only while this is True, which CloseDown sets
    ''' briefly.
    ''' </summary>
    Private AllowClose As Boolean = False

    ''' <summary>
    ''' Starts the asynchronous download, then blocks in a modal dialog. The result is OK after
    ''' InstallDownload and Cancel after the cancel button.
    ''' </summary>
    Public Function DownloadAndShow(ByVal Url As String, Optional ByVal Filename As String = Nothing, Optional ByVal Parent As System.Windows.Forms.IWin32Window = Nothing) As DialogResult
        Download(Url, Filename)
        Return MyBase.ShowDialog(Parent)
    End Function

    Public Sub Download(ByVal Url As String, Optional ByVal Filename As String = Nothing)
        'Strip off the query string to find the url
        Dim UrlNoQuery As String
        Dim qs As Integer = Url.IndexOf("?"c)
        If qs >= 0 Then
            UrlNoQuery = Url.Substring(0, qs)
        Else
            UrlNoQuery = Url
        End If
        If String.IsNullOrEmpty(Filename) Then
            Filename = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp,
                                              Guid.NewGuid().ToString() & System.IO.Path.GetExtension(UrlNoQuery))
        End If

        ' Checked before any file is deleted or field changed, so a running download keeps its
        ' target and state.
        If WebClient.IsBusy Then
            Throw New ApplicationException("Download already in progress")
        End If

        If My.Computer.FileSystem.FileExists(Filename) Then
            My.Computer.FileSystem.DeleteFile(Filename)
        End If

        DownloadUrl = UrlNoQuery

        DownloadedFile = Filename

        DownloadStartTime = DateTime.Now
        ' A relative or malformed Url throws here, after DownloadUrl and DownloadedFile have
        ' already been overwritten.
        Dim uri As New Uri(Url)
        LabelTitle.Text = "Downloading " & System.IO.Path.GetFileName(UrlNoQuery) & " from " & uri.Host
        PictureBox1.Enabled = True

        ' Each download gets a fresh WebClient; the previous one was just confirmed not busy.
        WebClient = New WebClient()
        WebClient.DownloadFileAsync(uri, DownloadedFile)
    End Sub

    Private Sub WebClient_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles WebClient.DownloadFileCompleted
        PictureBox1.Enabled = False
        ' A cancelled download changes nothing except PictureBox1, since ButtonCancel_Click has
        ' already closed the window.
        If Not e.Cancelled Then
            If e.Error Is Nothing Then
                LabelTitle.Text = "The download has successfully completed."
                LabelTime.Text = "Download Complete"
                ' With the checkbox set, the file is launched at once; otherwise the install
                ' controls are enabled and the tray icon starts blinking.
                If CheckBoxInstall.Checked Then
                    NotifyIcon.ShowBalloonTip(10000, "Download Succeeded",
                                              "The download has finished and is installing", ToolTipIcon.Info)
                    InstallDownload()
                Else
                    NotifyIcon.ShowBalloonTip(10000, "Download Succeeded",
                                              "The download has finished and is ready to install", ToolTipIcon.Info)
                    ButtonInstall.Enabled = True
                    InstallToolStripMenuItem.Enabled = True
                    BlinkerTimer.Enabled = True
                End If
            Else
                Me.Text = "Download Failed"
                LabelTitle.Text = "The download has failed (" & e.Error.Message & ")"
                LabelTitle.Font = GetFont(LabelTitle.Font, FontStyle.Bold)
                NotifyIcon.ShowBalloonTip(10000, "Download Failed",
                                          "The download has failed." & vbCrLf & vbCrLf & e.Error.Message, ToolTipIcon.Error)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the original font unchanged when the requested style cannot be built.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Font, ByVal Style As FontStyle) As Font
        Try
            Return New Font(Font, Style)
        Catch ex As ArgumentException
            'Happens with fonts that do not have a bold variant
            Return Font
        End Try
    End Function

    Private Sub WebClient_DownloadProgressChanged(sender As Object,
                                                  e As System.Net.DownloadProgressChangedEventArgs) Handles WebClient.DownloadProgressChanged
        ProgressBar1.Value = e.ProgressPercentage
        NotifyIcon.Text = "Downloading " & Path.GetFileName(DownloadUrl) & " (" & e.ProgressPercentage & "% copied)"

        Dim doneTime As DateTime

        ' Elapsed time since Download started; it feeds both the finish estimate and the rate.
        Dim PrimeResultDateTime As TimeSpan = DateTime.Now.Subtract(DownloadStartTime)
        ' Guards against dividing by zero and against an unknown total size, which WebClient
        ' reports as a non-positive value.
        If e.BytesReceived > 0 AndAlso e.TotalBytesToReceive > 0 Then
            ' Projects the finish time linearly. For example, a 10 MB total with 2.5 MB received
            ' after 5 s gives start plus 20 s, so 15 seconds remain.
            doneTime =
                DownloadStartTime.AddMilliseconds(
                    e.TotalBytesToReceive * PrimeResultDateTime.TotalMilliseconds / e.BytesReceived)

            ' One unit is chosen from the total so both figures match. For example, 3,145,728 of
            ' 5,242,880 bytes shows "3MB of 5MB".
            Dim SizeUnit As Long = GetSizeUnit(e.TotalBytesToReceive)

            LabelTime.Text = GetTimeToDisplay(doneTime.Subtract(DateTime.Now)) & " (" & GetSize(e.BytesReceived, SizeUnit) &
                             " of " & GetSize(e.TotalBytesToReceive, SizeUnit) & " copied)"
        End If

        If PrimeResultDateTime.TotalSeconds > 0 Then
            Dim rate As Double = e.BytesReceived / PrimeResultDateTime.TotalSeconds

            LabelRate.Text = GetSize(Convert.ToInt64(rate)) & "/Sec"
        End If
    End Sub

    ''' <summary>
    ''' A unit is chosen only once the size reaches 2 of it. For example, 3000 bytes is 2.93 KB and
    ''' returns 1024, while 2000 bytes is 1.95 KB and returns 1.
    ''' </summary>
    Private Function GetSizeUnit(ByVal Bytes As Long) As Long
        Dim Kbytes As Double = Bytes / 1024
        Dim MBytes As Double = Kbytes / 1024
        Dim GBytes As Double = MBytes / 1024

        If GBytes >= 2 Then
            Return 1024 * 1024 * 1024
        End If
        If MBytes >= 2 Then
            Return 1024 * 1024
        End If
        If Kbytes >= 2 Then
            Return 1024
        End If
        Return 1
    End Function

    ''' <summary>
    ''' The format ".##" gives at most two decimals and no leading zero, so 0.95 KB prints as
    ''' ".95KB". Any unit other than 1, 1024 or 1024² is shown in GB.
    ''' </summary>
    Private Function GetSize(ByVal Bytes As Long, ByVal Unit As Long) As String
        Dim Kbytes As Double = Bytes / 1024
        Dim MBytes As Double = Kbytes / 1024
        Dim GBytes As Double = MBytes / 1024

        Select Case Unit
            Case 1
                Return Bytes & " Bytes"
            Case 1024
                Return Kbytes.ToString(".##") & "KB"
            Case 1024 * 1024
                Return MBytes.ToString(".##") & "MB"
            Case Else
                Return GBytes.ToString(".##") & "GB"
        End Select
    End Function

    ''' <summary>
    ''' Picks its own unit using the same thresholds as GetSizeUnit; used for the rate, which has no
    ''' shared total.
    ''' </summary>
    Private Function GetSize(ByVal Bytes As Long) As String
        Dim Kbytes As Double = Bytes / 1024
        Dim MBytes As Double = Kbytes / 1024
        Dim GBytes As Double = MBytes / 1024

        If GBytes >= 2 Then
            Return GBytes.ToString(".##") & "GB"
        ElseIf MBytes >= 2 Then
            Return MBytes.ToString(".##") & "MB"
        ElseIf Kbytes >= 2 Then
            Return Kbytes.ToString(".##") & "KB"
        Else
            Return Bytes & " Bytes"
        End If
    End Function

    ''' <summary>
    ''' Uses the largest unit that reaches 2 and rounds it to a whole number. For example, 90
    ''' minutes is only 1.5 hours, so it prints "90 minutes". A negative span, meaning the estimate
    ''' has already passed, prints "Under 2 seconds".
    ''' </summary>
    Private Function GetTimeToDisplay(ByVal Timespan As TimeSpan) As String
        If Timespan.TotalDays >= 2 Then
            Return Timespan.TotalDays.ToString(".") & " days"
        ElseIf Timespan.TotalHours >= 2 Then
            Return Timespan.TotalHours.ToString(".") & " hours"
        ElseIf Timespan.TotalMinutes >= 2 Then
            Return Timespan.TotalMinutes.ToString(".") & " minutes"
        ElseIf Timespan.TotalSeconds >= 2 Then
            Return Timespan.TotalSeconds.ToString(".") & " seconds"
        Else
            Return "Under 2 seconds"
        End If
    End Function

    ''' <summary>
    ''' Cancels any running transfer, then closes through CloseDown so the close is not turned into
    ''' a hide.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click, CancelToolStripMenuItem.Click
        If WebClient.IsBusy Then
            WebClient.CancelAsync()
        End If
        DialogResult = Windows.Forms.DialogResult.Cancel
        CloseDown()
    End Sub

    Private Sub ButtonInstall_Click(sender As Object, e As EventArgs) Handles ButtonInstall.Click, InstallToolStripMenuItem.Click
        InstallDownload()
    End Sub

    Private Sub InstallDownload()
        BlinkerTimer.Enabled = False
        ' Restores the form icon if the blinker stopped while the information icon was showing.
        If Not IconNormal Then
            NotifyIcon.Icon = Icon
        End If
        ' A Win32Exception from launching the file is swallowed, so the window still closes with
        ' OK.
        Try
            Process.Start(DownloadedFile)
        Catch ex As System.ComponentModel.Win32Exception
        End Try
        DialogResult = Windows.Forms.DialogResult.OK
        CloseDown()
    End Sub

    Private Sub BlinkerTimer_Tick(sender As Object, e As EventArgs) Handles BlinkerTimer.Tick
        If IconNormal Then
            NotifyIcon.Icon = SystemIcons.Information
        Else
            NotifyIcon.Icon = Icon
        End If
        IconNormal = Not IconNormal
    End Sub

    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NotifyIcon.DoubleClick, OpenToolStripMenuItem.Click
        Show()
        [Select]()
    End Sub

    ''' <summary>
    ''' A user close only hides the window, leaving the transfer running with the tray icon as the
    ''' way back. Closes for other reasons, or from CloseDown, proceed.
    ''' </summary>
    Private Sub DownloadWindow_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing AndAlso _
            AllowClose = False Then
            Hide()
            e.Cancel = True
        End If
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Font = SystemFonts.IconTitleFont
    End Sub

    ''' <summary>
    ''' AllowClose is set only for the duration of Close, so later user closes go back to hiding the
    ''' window.
    ''' </summary>
    Public Sub CloseDown()
        AllowClose = True
        Close()
        AllowClose = False
    End Sub

    ''' <summary>
    ''' Both this handler and the DoubleClick handler reopen the window from the tray.
    ''' </summary>
    Private Sub NotifyIcon_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon.MouseDoubleClick
        OpenToolStripMenuItem_Click(sender, e)
    End Sub
End Class
