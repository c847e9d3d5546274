Imports System.Configuration
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Renvetro.Core.SampleBrowser
Imports Renvetro.SampleBrowser
Imports Xunit

<Collection("Wizard windows")>
Public Class SampleBrowserTests

    ''' <summary>
    ''' The edition's default samples, read as the sample browser's start (029) reads them.
    ''' </summary>
    Private Shared Function DefaultSamples() As Renvetro.SampleModel.Samples
        Const Edition As String = "Renvetro.Bppenu11.Edition.Commercial"
        ' The sample list is an embedded XML resource named after the edition's assembly,
        ' deserialized straight into the Samples model.
        Using Stream As Stream = Assembly.Load(Edition).GetManifestResourceStream(Edition & ".DefaultSamples.xml")
            Return DirectCast(New Xml.Serialization.XmlSerializer(GetType(Renvetro.SampleModel.Samples)).Deserialize(Stream), Renvetro.SampleModel.Samples)
        End Using
    End Function

    <Fact>
    Public Sub DefaultSamplesAreListedAndOneIsDownloadedAndOpened()
        ' The folder is created empty and then given only the sample's file, so the service has a
        ' file to hand out but no list of its own.
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        ' The service offers the sample's file but no catalogue, so the browser lists the defaults.
        Directory.CreateDirectory(Path.Combine(Folder, "samples", "bppenu11"))
        ' The text "plan" is read back from the downloaded file, which shows that the browser
        ' fetched this very file.
        File.WriteAllText(Path.Combine(Folder, "samples", "bppenu11", "Consulting.bpdx"), "plan")
        Using Server As New LocalServices.Server(0, Folder, Folder)
            Server.Start()
            ' The browser's web service address is redirected to the local server through its
            ' settings class, found by reflection.
            Dim Settings = CType(GetType(Renvetro.SampleBrowser.SampleBrowser).Assembly.GetType("Renvetro.SampleBrowser.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
            Settings("Renvetro_SampleBrowser_Server_Samples_Browser") = Server.Url & "Samples/Browser.asmx"

            ' OpenFormatExtensions includes "bpdx" and AllowOpen is set, so Open on
            ' Consulting.bpdx is expected to end as EnumAction.OpenFile.
            Dim Browser As New Renvetro.SampleBrowser.SampleBrowser With {.DefaultSamples = DefaultSamples(), .EditionIds = "bppenu11", .AllowOpen = True,
                                                  .OpenFormatExtensions = New String() {"bpdx", "bpd"}}
            Dim Opened As String = Nothing
            ' The Open event's filename is captured so it can be compared with the filename in the
            ' action that Go returns.
            AddHandler Browser.Open, Sub(sender, e) Opened = e.Filename
            Dim Listed As String() = Nothing
            Dim Action As SampleBrowserAction
            ' The scripted step runs on timer ticks while Go shows its window. It returns False,
            ' and so is retried, until the window is visible.
            Using ActivatorTests.Script(
                Function()
                    Dim Window As SampleBrowserWindow = Application.OpenForms.OfType(Of SampleBrowserWindow).FirstOrDefault()
                    If Window Is Nothing OrElse Not Window.Visible Then Return False
                    Dim List As ListView = ActivatorTests.Find(Of ListView)(Window)
                    ' The item names are read before Open is clicked, because the window goes away
                    ' afterwards.
                    Listed = List.Items.Cast(Of ListViewItem).Select(Function(i) i.Name).ToArray()
                    ' Go chose the sample by its key; Open fetches its file from the service.
                    Dim Open As Button = AllButtons(Window).First(Function(b) b.Text = "Open")
                    ' The click is posted, so this tick returns before the click handler runs and
                    ' closes the window.
                    Window.BeginInvoke(New MethodInvoker(AddressOf Open.PerformClick))
                    Return True
                End Function)
                ' Go returns once the window closes. Leaving the Using block disposes the script
                ' timer, which rethrows any failure raised in the step.
                Action = Browser.Go(Nothing, "Consulting")
            End Using

            Assert.Equal({"Bakery", "Consulting", "Software"}, Listed)
            Assert.Equal(EnumAction.OpenFile, Action.Action)
            Assert.Equal(Action.Filename, Opened)
            Assert.Equal("Consulting.bpdx", Path.GetFileName(Action.Filename))
            Assert.Equal("plan", File.ReadAllText(Action.Filename))
            File.Delete(Action.Filename)
        End Using
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' Depth-first search of the whole control tree: each button is added before the buttons nested
    ''' inside it, so First picks the earliest "Open" in that order.
    ''' </summary>
    Private Shared Function AllButtons(ByVal Parent As Control) As IEnumerable(Of Button)
        Dim Found As New List(Of Button)
        For Each Child As Control In Parent.Controls
            If TypeOf Child Is Button Then Found.Add(DirectCast(Child, Button))
            Found.AddRange(AllButtons(Child))
        Next
        Return Found
    End Function

End Class
