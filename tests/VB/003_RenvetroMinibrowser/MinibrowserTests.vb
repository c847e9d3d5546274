Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Renvetro.Minibrowser
Imports Xunit

Public Class MinibrowserTests

    ' The WebBrowser control has no engine under Mono: the test raises its Navigating event.
    Private Shared Function Navigate(ByVal Window As BrowserWindow, ByVal Url As String) As WebBrowserNavigatingEventArgs
        ' WebBrowser1 is a non-public property of the Minibrowser inside the window, so it is read
        ' by reflection.
        Dim Browser = CType(GetType(Renvetro.Minibrowser.Minibrowser).GetProperty("WebBrowser1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Window.Minibrowser), WebBrowser)
        Dim e As New WebBrowserNavigatingEventArgs(New Uri(Url), "")
        ' The protected OnNavigating raises Navigating to the window's handlers. The same args
        ' object is returned so the caller can read the Cancel those handlers set.
        GetType(WebBrowser).GetMethod("OnNavigating", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Browser, {e})
        Return e
    End Function

    <Fact>
    Public Sub OutsideLinkIsRedirectedThroughTheServiceWithTheSerial()
        ' A Guid-named folder keeps each run's files apart.
        Dim data As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(data)
        ' Each line maps an outside URL, then a tab, to its target. The test expects
        ' #SerialNumber# to be replaced by the window's SerialNumber.
        File.WriteAllText(Path.Combine(data, "redirects.txt"), "http://www.example.com/partners" & vbTab & "http://partners.example/go?serial=#SerialNumber#")
        Using server As New LocalServices.Server(0, data, data)
            server.Start()
            Dim settings = CType(GetType(Renvetro.Minibrowser.Minibrowser).Assembly.GetType("Renvetro.Minibrowser.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
            ' The redirect service address comes from server.Url instead of a fixed address, so
            ' the minibrowser reaches this local server.
            settings("Renvetro_Minibrowser_Server_Redirect_RedirectionService") = server.Url & "Redirect/Services.asmx"

            Using window As New BrowserWindow With {.HomeUrl = Path.Combine(data, "default.htm"), .SerialNumber = "ABCDE12345"}
                ' GetRemoteUrl is non-public, so it is called directly through reflection.
                Dim GetRemoteUrl As MethodInfo = GetType(Renvetro.Minibrowser.Minibrowser).GetMethod("GetRemoteUrl", BindingFlags.NonPublic Or BindingFlags.Instance)
                Assert.Equal("http://partners.example/go?serial=ABCDE12345", GetRemoteUrl.Invoke(window.Minibrowser, {"http://www.example.com/partners"}))
            End Using
        End Using
        ' This runs only after both Using blocks have disposed the window and the server.
        Directory.Delete(data, True)
    End Sub

    <Fact>
    Public Sub PagesOfTheHomeSiteLoadButOtherLocalFilesAreStopped()
        Using window As New BrowserWindow With {.HomeUrl = Path.Combine(Path.GetTempPath(), "Resources", "default.htm")}
            ' Neither file has to exist, since only the Navigating event is raised. A page in the
            ' home folder, even with a fragment, is let through, while setup.exe in that same
            ' folder is cancelled.
            Assert.False(Navigate(window, New Uri(Path.Combine(Path.GetTempPath(), "Resources", "plan.htm")).AbsoluteUri & "#top").Cancel)
            Assert.True(Navigate(window, New Uri(Path.Combine(Path.GetTempPath(), "Resources", "setup.exe")).AbsoluteUri).Cancel)
        End Using
    End Sub

End Class
