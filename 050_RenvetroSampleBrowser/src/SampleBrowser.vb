''' <summary>
''' Implements the sample-browser interface by building a new modal SampleBrowserWindow on each Go
''' call, copying this object's settings onto it and relaying the window's Import and Open events
''' through its own events. Go blocks until the dialog closes, then returns the action the window
''' recorded and disposes of the window.
''' </summary>
Public Class SampleBrowser
    Implements Renvetro.Core.SampleBrowser.ISampleBrowser

    Public DefaultSamples As Renvetro.SampleModel.Samples
    Public HelpSystem As Renvetro.Core.HelpSystem.IHelpSystem
    Public HelpId As String = "Sample_Plan_Browser"

    Public Property AllowImport() As Boolean Implements Renvetro.Core.SampleBrowser.ISampleBrowser.AllowImport
    Public Property AllowOpen() As Boolean Implements Renvetro.Core.SampleBrowser.ISampleBrowser.AllowOpen

    ''' <summary>
    ''' Parent becomes the dialog owner only when it is an IWin32Window; any other object, or
    ''' Nothing, shows the dialog without an owner. The result stays Close unless the window
    ''' recorded an import or an open before closing.
    ''' </summary>
    Public Function Go(ByVal Parent As Object, ByVal SampleKey As String) As Renvetro.Core.SampleBrowser.SampleBrowserAction Implements Renvetro.Core.SampleBrowser.ISampleBrowser.Go
        Dim SB As New SampleBrowserWindow
        AddHandler SB.Import, AddressOf SampleBrowserWindow_Import
        AddHandler SB.Open, AddressOf SampleBrowserWindow_Open

        SB.AllowImport = AllowImport
        SB.AllowOpen = AllowOpen

        ' Settings are copied at each call, so changing these fields affects only later Go calls
        ' and never a dialog that is already showing.
        SB.ViewFormatExtension = Me.ViewFormatExtension
        SB.OpenFormatExtensions = Me.OpenFormatExtensions

        SB.HelpSystem = Me.HelpSystem
        SB.HelpId = Me.HelpId
        SB.ProductCode = Me.ProductCode
        SB.EditionIds = Me.EditionIds
        SB.DefaultSamples = Me.DefaultSamples
        SB.SerialNumber = Me.SerialNumber

        Dim Owner As System.Windows.Forms.IWin32Window = Nothing
        If TypeOf Parent Is System.Windows.Forms.IWin32Window Then
            Owner = DirectCast(Parent, System.Windows.Forms.IWin32Window)
        End If

        If Not String.IsNullOrEmpty(SampleKey) Then SB.SamplesView.SelectSample(SampleKey)
        SB.MinimizeBox = False

        SB.ShowDialog(Owner)
        ' Handlers are detached once the modal loop ends, so the disposed window no longer refers
        ' back to this object.
        RemoveHandler SB.Import, AddressOf SampleBrowserWindow_Import
        RemoveHandler SB.Open, AddressOf SampleBrowserWindow_Open
        ' The result is captured before Dispose so the returned value does not depend on the
        ' disposed form.
        Dim Result As Renvetro.Core.SampleBrowser.SampleBrowserAction = SB.Action
        SB.Dispose()
        Return Result
    End Function

    Public ViewFormatExtension As String = "pdf"
    Public OpenFormatExtensions() As String
    Public ProductCode As String
    ''' <summary>
    ''' A comma-separated list that the window splits into separate edition ids.
    ''' </summary>
    Public EditionIds As String
    Public SerialNumber As String

    ''' <summary>
    ''' The original sender and argument object are passed on unchanged, so a handler that sets
    ''' e.Cancel is seen by the window and keeps it open.
    ''' </summary>
    Private Sub SampleBrowserWindow_Import(ByVal sender As Object, ByVal e As Renvetro.Core.OpenSampleEventArgs)
        RaiseEvent Import(sender, e)
    End Sub

    Private Sub SampleBrowserWindow_Open(ByVal sender As Object, ByVal e As Renvetro.Core.OpenSampleEventArgs)
        RaiseEvent Open(sender, e)
    End Sub

    Public Event Import As Renvetro.Core.SampleBrowser.ISampleBrowser.ImportEventHandler Implements Renvetro.Core.SampleBrowser.ISampleBrowser.Import
    Public Event Open As Renvetro.Core.SampleBrowser.ISampleBrowser.OpenEventHandler Implements Renvetro.Core.SampleBrowser.ISampleBrowser.Open
End Class
