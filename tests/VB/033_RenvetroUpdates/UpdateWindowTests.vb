Imports System.Configuration
Imports System.IO
Imports System.Windows.Forms
Imports Renvetro.Updates
Imports Xunit

<Collection("Wizard windows")>
Public Class UpdateWindowTests

    <Fact>
    Public Sub UpdateIsOfferedByTheServer()
        Dim data As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        ' Updates are served from an updates\<product>\<version> folder; 11.0.5 is newer than the
        ' 11.0.2 the window reports.
        Dim folder As String = Path.Combine(data, "updates", "BPPRUS11", "11.0.5")
        Directory.CreateDirectory(folder)
        ' The installer is 2 * 1024 * 1024 = 2,097,152 zero bytes, which the window shows as "2
        ' MB".
        File.WriteAllBytes(Path.Combine(folder, "setup.exe"), New Byte(2 * 1024 * 1024 - 1) {})
        Using server As New LocalServices.Server(0, data, data)
            server.Start()
            ' The settings object is reached by reflection through My.MySettings.Default, and the
            ' service URL is pointed at the local server's Services.asmx.
            Dim settings = CType(GetType(UpdateHelper).Assembly.GetType("Renvetro.Updates.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
            settings("Renvetro_Updates_Server_Updates_Services") = server.Url & "Updates/Services.asmx"

            ' Pressing ButtonCheck queries the server with this product, serial and version.
            Using window As New UpdateWindow With {.SerialNumber = "BPPRUS11-0000", .ProductId = "BPPRUS11", .Version = "11.0.2"}
                window.Show()
                CType(window.Controls.Find("ButtonCheck", True)(0), Button).PerformClick()
                Assert.Equal("11.0.5", window.Controls.Find("LabelServerVersion", True)(0).Text)
                Assert.Equal("2 MB", window.Controls.Find("LabelSize", True)(0).Text)
                Assert.Equal("27 seconds (broadband)", window.Controls.Find("LabelBroadbandTime", True)(0).Text)
                Assert.True(window.Controls.Find("ButtonDownload", True)(0).Enabled)
                Using web As New Net.WebClient
                    ' The offered URL serves the whole file, byte count included.
                    Assert.Equal(2 * 1024 * 1024, web.DownloadData(window.UpdateInfo.Url).Length)
                End Using
            End Using

            ' Nothing newer than the caller's version is offered.
            Assert.False(UpdateHelper.GetUpdateInfo(True, "BPPRUS11-0000", "BPPRUS11", "11.0.5").Available)
        End Using
        ' The data folder is deleted after the server has been disposed.
        Directory.Delete(data, True)
    End Sub

End Class
