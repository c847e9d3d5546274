Imports System.Configuration
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Checks where the running program finds three things: its resources browser, its sample catalogue
''' and its help page. Each test goes through StartupTests.RunProgram with steps that wait for a
''' window and then act on it. Members that are not public are reached by reflection: the desktop's
''' Application field, a link's OnLinkClicked, the sample browser's settings and the help
''' controller's GetUrl. Values are captured inside the steps and asserted after RunProgram returns.
''' Application.ExitThread ends each run. The samples test points the sample browser at a
''' LocalServices.Server run for the test's duration.
''' </summary>
<Collection("Wizard windows")>
Public Class ResourcesSamplesHelpTests

    ''' <summary>
    ''' Nothing until the desktop form is open.
    ''' </summary>
    Private Shared Function Desktop() As Renvetro.Core.Windows.Desktop.Desktop
        Return StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
    End Function

    ' The running program's Application, as its desktop holds it.
    Private Shared Function App() As Renvetro.Core.Windows.Application
        ' Reads the desktop's non-public instance field named Application.
        Return CType(GetType(Renvetro.Core.Windows.Desktop.Desktop).GetField("Application", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Desktop()), Renvetro.Core.Windows.Application)
    End Function

    Private Shared Function Click(ByVal Window As Form, ByVal Button As Button) As Boolean
        ' The click is posted, so the calling step returns before anything the button opens starts
        ' running. Returning True lets a step end with this call.
        Window.BeginInvoke(New MethodInvoker(AddressOf Button.PerformClick))
        Return True
    End Function

    ' Tools > Resources is 003's browser on the home page installed beside the program, with
    ' the product's serial for the redirect service. (Under Mono its window never finishes loading
    ' the page, so the test reads what the program joined instead of clicking.)
    <Fact>
    Public Sub ResourcesAreTheBrowserOnTheHomePageBesideTheProgram()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Resources As Object = Nothing, Serial As String = Nothing
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
            Function()
                If Desktop() Is Nothing Then Return False
                ' Both values are read from the running product before the message loop is ended.
                Resources = App().Product.AppResources
                Serial = App().Product.SerialNumber.SerialNumber
                ' ExitThread ends the program's message loop, so no closing steps are needed.
                Application.ExitThread()
                Return True
            End Function)

        Dim Browser = Assert.IsType(Of Renvetro.Minibrowser.Browser)(Resources)
        ' LocalPath must be the "Resources" folder next to the main assembly, not a folder found
        ' from the current directory.
        Assert.Equal(Path.Combine(Path.GetDirectoryName(Assembly.Load("Renvetro").Location), "Resources"), Browser.LocalPath)
        ' The home page file inside that folder must contain the online resources address.
        Assert.Contains("http://resources.example/bppenu11/online", File.ReadAllText(Path.Combine(Browser.LocalPath, Browser.HomePage)))
        Assert.Equal(Serial, Browser.SerialNumber)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' The start screen's samples link lists the catalogue the local services offer; a search
    ' narrows it and the sample found opens as the plan.
    <Fact>
    Public Sub StartScreenSamplesAreListedSearchedAndOpened()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' Each run gets a fresh data folder for the server, which is deleted after the asserts.
        Dim Data As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim Listed As String() = Nothing, Found As String() = Nothing, Title As String = Nothing, Opened As String = Nothing
        Using Server As New LocalServices.Server(0, Data, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LocalServicesFiles"))
            Server.Start()
            ' The sample browser's settings class is found by reflection in its own assembly. Its
            ' service address is pointed at the local server before the program starts.
            Dim Settings = CType(GetType(Renvetro.SampleBrowser.SampleBrowser).Assembly.GetType("Renvetro.SampleBrowser.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
            Settings("Renvetro_SampleBrowser_Server_Samples_Browser") = Server.Url & "Samples/Browser.asmx"
            Dim Samples = Function() StartupTests.OpenForm(Of Renvetro.SampleBrowser.SampleBrowserWindow)()
            StartupTests.RunProgram({},
                Function()
                    Dim Start = StartupTests.OpenForm(Of Renvetro.Core.Windows.StartDocument)()
                    If Start Is Nothing Then Return False
                    Dim Link = CType(Start.Controls.Find("LinkSamples", True)(0), LinkLabel)
                    ' The first link of LinkSamples is clicked through its protected
                    ' OnLinkClicked, posted so the step returns first.
                    Start.BeginInvoke(New MethodInvoker(Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})))
                    Return True
                End Function,
                Function()
                    ' No PDF reader here: the warning is answered OK.
                    Dim Warning = StartupTests.OpenForm(Of Renvetro.Core.Windows.SuperMessageBox)()
                    ' The step waits until the warning is open and then posts its OK click.
                    Return Warning IsNot Nothing AndAlso Click(Warning, StartupTests.AllControls(Of Button)(Warning).First(Function(b) b.Text = "OK"))
                End Function,
                Function()
                    If Samples() Is Nothing Then Return False
                    Dim List As ListView = StartupTests.AllControls(Of ListView)(Samples()).First()
                    ' Lists the item names before the search. Found repeats this after Search and
                    ' must hold only the matching sample.
                    Listed = List.Items.Cast(Of ListViewItem).Select(Function(i) i.Name).ToArray()
                    StartupTests.AllControls(Of TextBox)(Samples()).First().Text = "consult"
                    StartupTests.AllControls(Of Button)(Samples()).First(Function(b) b.Text = "Search").PerformClick()
                    Found = List.Items.Cast(Of ListViewItem).Select(Function(i) i.Name).ToArray()
                    ' The first item left after the search is the one opened.
                    List.Items(0).Selected = True
                    Return Click(Samples(), StartupTests.AllControls(Of Button)(Samples()).First(Function(b) b.Text = "Open"))
                End Function,
                Function()
                    ' The sample opens on the desktop with its setup, which is closed.
                    Dim Setup As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = "Plan Setup")
                    If Desktop() Is Nothing OrElse Setup Is Nothing Then Return False
                    Title = App().GetDocumentTitle()
                    ' This is the sample's plan file in the Samples folder beside the sample
                    ' browser's assembly. The test deletes it after the asserts.
                    Opened = Path.Combine(Path.GetDirectoryName(Assembly.Load("Renvetro.SampleBrowser").Location), "Samples", "Consulting.bpdx")
                    Setup.Close()
                    Return True
                End Function,
                Function()
                    Application.ExitThread()
                    Return True
                End Function)
        End Using

        Assert.Equal({"Bakery", "Consulting"}, Listed)
        Assert.Equal({"Consulting"}, Found)
        Assert.Equal("Consulting Firm", Title)
        File.Delete(Opened)
        Directory.Delete(Data, True)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' Help > Contents, from a program started in another folder, opens the help page installed
    ' beside the program, and the help's visits go to the session's usage log.
    <Fact>
    Public Sub HelpOpensThePageBesideTheProgramAndLogsToTheSession()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' The current directory is moved to the temp folder, so a help path resolved from it would
        ' miss. It is restored after the run.
        Dim Folder As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = Path.GetTempPath()
        Dim Help As Renvetro.WebHelp.HelpWindowController = Nothing, Logger As Object = Nothing, Url As String = Nothing
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
            Function()
                If Desktop() Is Nothing Then Return False
                ' Posted, so the step returns before the help window opens.
                Desktop().BeginInvoke(New MethodInvoker(AddressOf StartupTests.MenuItem(Desktop(), "Contents").PerformClick))
                Return True
            End Function,
            Function()
                Dim Window = StartupTests.OpenForm(Of Renvetro.WebHelp.HelpWindow)()
                If Window Is Nothing Then Return False
                Help = CType(App().Product.HelpSystem, Renvetro.WebHelp.HelpWindowController)
                ' GetUrl is non-public and is invoked on the product's help controller to read the
                ' page it opens.
                Url = CStr(GetType(Renvetro.WebHelp.HelpWindowController).GetMethod("GetUrl", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Help, Nothing))
                Logger = App().CdiLogger
                ' The help window is closed before the message loop ends.
                Window.Close()
                Application.ExitThread()
                Return True
            End Function)
        Environment.CurrentDirectory = Folder

        ' The page must be the one under Help\Standard beside the main assembly, whatever the
        ' current directory.
        Assert.Equal(Path.Combine(Path.GetDirectoryName(Assembly.Load("Renvetro").Location), "Help", "Standard", "help_csh.htm"), Url)
        Dim Page As String = File.ReadAllText(Url)
        ' Each anchor must appear in the page as a name attribute.
        For Each Anchor As String In {"|", "|index", "|search", "Sample_Plan_Browser", "Tools_Template_Manager"}
            Assert.Contains("name=""" & Anchor & """", Page)
        Next
        Assert.NotNull(Logger)
        ' The help controller must hold the same logger instance as the application.
        Assert.Same(Logger, Help.CdiLogger)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
