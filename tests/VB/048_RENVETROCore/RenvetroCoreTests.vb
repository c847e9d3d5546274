Imports System.IO
Imports Renvetro.Core
Imports Renvetro.Editions
Imports Renvetro.Packaging
Imports Xunit

Public Class RenvetroCoreTests

    <Fact>
    Public Sub PackageKeepsRootPartsAndArchivesUnderTheirKey()
        ' A unique temporary name keeps runs apart, and the Finally below deletes the file even
        ' when an assertion fails.
        Dim Filename As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".bpdx")
        Try
            Dim Pack As Package = Package.Open(Filename, FileAccess.Write)
            ' Each part holds one byte, the first character of its name, so reading back "V"
            ' proves the nested part was the one returned.
            For Each Name As String In {"Fenbetix.xml", "VersionA\Fenbetix.xml"}
                Using Part As Stream = Pack.CreatePart(New Uri(Name, UriKind.Relative), "application/xml").GetStream()
                    Part.WriteByte(AscW(Name(0)))
                End Using
            Next
            Pack.Close()

            Pack = Package.Open(Filename, FileAccess.Read)
            Try
                ' The name written with a backslash is listed with a forward slash, in the order
                ' the parts were created.
                Assert.Equal(New String() {"Fenbetix.xml", "VersionA/Fenbetix.xml"}, Pack.Partnames.ToArray())
                Assert.Equal(AscW("V"c), Pack.GetPart(New Uri("VersionA/Fenbetix.xml", UriKind.Relative)).GetStream().ReadByte())
                ' A leading slash names the same root part.
                Assert.True(Pack.PartExists(New Uri("/Fenbetix.xml", UriKind.Relative)))
                Assert.Null(Pack.GetPart(New Uri("VersionA/Workbook.xls", UriKind.Relative)))
            Finally
                Pack.Close()
            End Try
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    <Fact>
    Public Sub SerialThatCannotBeVerifiedDoesNotPassTheGate()
        Dim ProductKey As String = "test-" & Guid.NewGuid.ToString
        ' The verifier passed here accepts every code, and a fresh product key keeps this test's
        ' registry values apart from any others.
        Dim Helper As New SerialHelper(Function(Code) True, ProductKey)
        Try
            Assert.False(Helper.SerialExists())
            Helper.SaveSerialNumber("12345678901234567890")
            ' Twenty digits are shown in four groups of five, joined by dashes.
            Assert.Equal("12345-67890-12345-67890", Helper.FormattedSerialNumber)
            Assert.False(Helper.SerialExists())
            Assert.False(Helper.IsSerialNumberValid("12345678901234567890"))
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\" & ProductKey, False)
        End Try
    End Sub

    <Fact>
    Public Sub GroupsLoadListsUnderKeysThatIgnoreCase()
        Dim Xml As String = "<Groups><Group Key='Common'><Item>a.xml</Item><Item>b.xml</Item></Group><Group Key='Empty'/></Groups>"
        Dim Loaded As Groups = Groups.Load(System.Xml.XmlReader.Create(New StringReader(Xml)))
        ' Asking for "common" finds the group keyed "Common", and a group with no items loads as
        ' an empty list.
        Assert.Equal(New String() {"a.xml", "b.xml"}, Loaded("common").ToArray())
        Assert.Empty(Loaded("EMPTY"))
    End Sub

    <Fact>
    Public Sub SuperGroupsLoadStepsOverAnEmptyList()
        Dim Xml As String = "<Root><Sets/><Sets><Set Key='Main'><Group Key='A'><Item>a.xml</Item></Group></Set></Sets></Root>"
        Dim Reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(New StringReader(Xml))
        ' Once Root is consumed, the first Load reads the empty Sets and the second continues from
        ' the next Sets, so each call moves the reader forward.
        Reader.ReadStartElement("Root")
        Assert.Empty(SuperGroups.Load(Reader))
        Assert.Equal(New String() {"a.xml"}, SuperGroups.Load(Reader)("main")("a").ToArray())
    End Sub

End Class
