' A modal form that hosts a samples view. It passes the product, serial, edition and format
' settings through to SamplesView, loads the sample list on Load (falling back to DefaultSamples),
' and turns the view's Import and Open requests into a recorded SampleBrowserAction plus a
' DialogResult. Each request is first raised as a cancellable event, and the form records it and
' closes only if no handler cancels. The window's position, size and maximized state persist in
' My.Settings across runs, and the Loaded flag keeps startup layout changes from being saved.
Imports Renvetro.Core.SampleBrowser
Imports Renvetro.Core.HelpSystem

Public Class SampleBrowserWindow

    Public DefaultSamples As SampleModel.Samples

    Public HelpSystem As IHelpSystem
    Public HelpId As String

    Public Event Import(ByVal sender As Object, ByVal e As Renvetro.Core.OpenSampleEventArgs)
    Public Event Open(ByVal sender As Object, ByVal e As Renvetro.Core.OpenSampleEventArgs)

    ''' <summary>
    ''' Starts as Close, so closing through the view's Close event or the window frame reports
    ''' Close; Import and Open overwrite it just before closing.
    ''' </summary>
    Private _Action As New SampleBrowserAction(EnumAction.Close)

    Public ReadOnly Property Action() As SampleBrowserAction
        Get
            Return _Action
        End Get
    End Property

    Public Property SerialNumber() As String
        Get
            Return SamplesView.SerialNumber
        End Get
        Set(ByVal Value As String)
            SamplesView.SerialNumber = Value
        End Set
    End Property

    Public Property ViewFormatExtension() As String
        Get
            Return SamplesView.ViewFormatExtension
        End Get
        Set(ByVal Value As String)
            SamplesView.ViewFormatExtension = Value
        End Set
    End Property

    Public Property OpenFormatExtensions() As String()
        Get
            Return SamplesView.OpenFormatExtensions
        End Get
        Set(ByVal Value As String())
            SamplesView.OpenFormatExtensions = Value
        End Set
    End Property

    Public Function LoadSamples() As SampleModel.Samples
        Dim Samples As SampleModel.Samples

        Samples = SamplesView.LoadSamples()
        ' When the view returns Nothing, DefaultSamples is used instead, which may itself be
        ' Nothing.
        If Samples Is Nothing Then Samples = DefaultSamples

        Return Samples
    End Function

    Public Property EditionIds() As String
        Get
            ' Round trip: setting "a,b" stores {"a","b"} and reads back "a,b"; Nothing stores an
            ' empty array that reads back as an empty string.
            Return String.Join(",", SamplesView.EditionIds)
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                SamplesView.EditionIds = New String() {}
            Else
                SamplesView.EditionIds = Value.Split(","c)
            End If
        End Set
    End Property
    Public Property ProductCode() As String
        Get
            Return SamplesView.ProductCode
        End Get
        Set(ByVal Value As String)
            SamplesView.ProductCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs on every close; RanOnce makes the next Load restore the saved bounds instead of using
    ''' the Windows default placement.
    ''' </summary>
    Private Sub SampleBrowserWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        My.Settings.RanOnce = True
        My.Settings.Maximized = (WindowState = FormWindowState.Maximized)
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Example: a 9-unit font with SizeOffset 2 gives 11 units in the requested style; if the
    ''' family rejects that style with ArgumentException, the original font's style is used.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Font, ByVal SizeOffset As Integer, Optional ByVal Style As FontStyle = FontStyle.Regular) As Font
        Try
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As ArgumentException
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function

    Private Sub SampleBrowserWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set first so that DefaultPage1 gets its larger size from the system icon-title font.
        Me.Font = System.Drawing.SystemFonts.IconTitleFont

        DefaultPage1.Font = GetFont(Me.Font, 2)
        If My.Settings.RanOnce Then
            ' Normal is set first so that the saved Location and Size apply to the restored
            ' bounds, and only after that is the window maximized if that was saved.
            WindowState = FormWindowState.Normal
            Location = My.Settings.Location
            Size = My.Settings.Size
            If My.Settings.Maximized Then
                WindowState = FormWindowState.Maximized
            End If
        Else
            StartPosition = FormStartPosition.WindowsDefaultBounds
            ' On the first run the current bounds are stored, so the settings hold values even if
            ' the user never moves or resizes the window.
            My.Settings.Size = Size
            My.Settings.Location = Location
        End If
        SamplesView.Samples = LoadSamples()
        ' Set last so the LocationChanged and SizeChanged events raised while restoring bounds
        ' above do not overwrite the saved settings.
        Loaded = True
    End Sub

    Private Sub SamplesView_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles SamplesView.Close
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub SamplesView_Help(ByVal sender As Object, ByVal e As System.EventArgs) Handles SamplesView.Help
        HelpSystem.ShowTopic(HelpId, Me)
    End Sub

    Private Sub SamplesView_Import(ByVal sender As Object, ByVal e As SampleEventArgs) Handles SamplesView.Import
        ' When AllowImport is false, the request is ignored; a handler that cancels leaves the
        ' window open and Action unchanged.
        If AllowImport Then
            Dim e2 As New Renvetro.Core.OpenSampleEventArgs(e.Filename)
            RaiseEvent Import(sender, e2)
            If Not e2.Cancel Then
                _Action.Action = EnumAction.Import
                _Action.Filename = e.Filename
                DialogResult = DialogResult.OK
                Close()
            End If
        End If
    End Sub

    Private Sub SamplesView_Open(ByVal sender As Object, ByVal e As SampleEventArgs) Handles SamplesView.Open
        If _AllowOpen Then
            Dim e2 As New Renvetro.Core.OpenSampleEventArgs(e.Filename)
            RaiseEvent Open(sender, e2)
            If Not e2.Cancel Then
                _Action.Action = EnumAction.OpenFile
                _Action.Filename = e.Filename
                DialogResult = DialogResult.OK
                Close()
            End If
        Else
            ' When opening is not allowed, the file goes to the shell, which opens it with its
            ' associated application, and the dialog stays open.
            Process.Start(e.Filename)
        End If
    End Sub

    ''' <summary>
    ''' This flag is kept on the view, while AllowOpen lives only on the form.
    ''' </summary>
    Public Property AllowImport() As Boolean
        Get
            Return SamplesView.AllowImport
        End Get
        Set(ByVal value As Boolean)
            SamplesView.AllowImport = value
        End Set
    End Property

    Private _AllowOpen As Boolean = False

    Public Property AllowOpen() As Boolean
        Get
            Return _AllowOpen
        End Get
        Set(ByVal value As Boolean)
            _AllowOpen = value
        End Set
    End Property

    Private Sub SampleBrowserWindow_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        ' Only bounds in the normal state are saved, so maximizing or minimizing never overwrites
        ' the restore bounds.
        If Loaded AndAlso WindowState = FormWindowState.Normal Then
            My.Settings.Location = Location
        End If
    End Sub
    Private Sub SampleBrowserWindow_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If Loaded AndAlso WindowState = FormWindowState.Normal Then
            My.Settings.Size = Size
        End If
    End Sub

    Private Loaded As Boolean = False
End Class
