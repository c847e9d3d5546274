Imports System.Configuration
Imports System.IO
Imports System.Linq
Imports System.Xml.Linq
Imports Renvetro.Cdi
Imports Xunit

Public Class CdiHelperTests

    <Fact>
    Public Sub SessionIsLoggedSentAndKeptByTheServer()
        ' A fresh folder under the temp path serves as the server's data store, so this run's
        ' stored sessions are kept apart from other runs. The folder is deleted at the end.
        Dim data As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Using server As New LocalServices.Server(0, data, data)
            server.Start()
            ' The settings class is reached by reflection through the library's assembly. Its
            ' service address is pointed at the local server before any send.
            Dim settings = CType(GetType(CdiHelper).Assembly.GetType("Renvetro.Cdi.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
            settings("Renvetro_Cdi_Server_Cdi_Services") = server.Url & "Cdi/Services.asmx"

            Dim helper As New CdiHelper With {.UserId = Guid.NewGuid(), .ProductId = "BPPRUS11"}
            helper.KillAllSessions()
            ' Disposing the logger ends the session. The kept log then holds a "Close" entry after
            ' the one added here.
            Using logger As CdiLogger = CdiHelper.StartSession("11.0.1")
                ' The tab inside the extra text is not kept: the stored Extra value read back
                ' below is "SaveAs".
                logger.AddEntry("MenuClick", "Save" & vbTab & "As")
            End Using

            Assert.True(helper.SendSession())
            ' The log left with the first send.
            Assert.False(helper.SendSession())

            Dim ns As XNamespace = "https://logging.example/Cdi"
            ' Single() fails unless exactly one file was stored under the user's folder, so the
            ' second, failed send must not have stored another.
            Dim kept As XElement = XElement.Load(Directory.GetFiles(Path.Combine(data, "cdi", helper.UserId.ToString())).Single())
            Assert.Equal("BPPRUS11", kept.Element(ns + "ProductId").Value)
            Assert.Equal("11.0.1", kept.Element(ns + "CdiSession").Element(ns + "Version").Value)
            Dim entries = kept.Descendants(ns + "CdiEntry").ToList()
            Assert.Equal({"MenuClick", "Close"}, entries.Select(Function(e) e.Element(ns + "Action").Value))
            Assert.Equal("SaveAs", entries(0).Element(ns + "Extra").Value)
        End Using
        ' The folder is removed only after the server has been disposed.
        Directory.Delete(data, True)
    End Sub

End Class
