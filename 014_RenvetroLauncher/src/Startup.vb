' Finds which product a file belongs to, then starts that product's registered launch command with
' the file path. The path comes from the first command-line argument. A file that parses as plain
' XML is read with the older lowercase layout. Any other file is opened as a package and its
' Fenbetix.xml part is read. If the product cannot be found, a dialog offers a support page and
' the program exits; any later failure shows the exception text.
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports Renvetro.Packaging
Imports Renvetro.Launcher.Registration

Module Startup

    <STAThread()> _
    Sub Main()
        Try
            Dim MyCommandLine As String
            Dim args As String() = Environment.GetCommandLineArgs()
            Dim Orig_CommandLine As String
            Dim Product As String
            Try
                ' args(0) is this program's own path. With no file argument, args(1) is out of
                ' range and lands in the catch below.
                Product = GetProductId(args(1))
            Catch ex As Exception
                Dim result As DialogResult = MessageBox.Show("There was an error opening this file.  Click OK to continue to our support web page to find out more about how to open this file.", "Open File", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                If result = Windows.Forms.DialogResult.OK Then
                    System.Diagnostics.Process.Start("http://support.example/AppFeatures/OpenEdition.aspx")
                End If
                Return
            End Try
            MyCommandLine = Registration.Registration.GetCommandLine(Product.ToLower)
            ' The quotes keep a path that contains spaces as a single argument.
            Orig_CommandLine = """" & args(1) & """"
            Dim MyProcess As Process = Process.Start(MyCommandLine, Orig_CommandLine)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Function GetProductId(ByVal Filename As String) As String
        If IsOldProduct(Filename) Then
            Return GetOldProductId(Filename)
        Else
            Return GetNewProductId(Filename)
        End If
    End Function

    Private Function IsOldProduct(ByVal Filename As String) As Boolean
        Dim xd As New XmlDocument
        ' Clearing the resolver stops external DTDs and entities from being fetched while parsing.
        xd.XmlResolver = Nothing

        Try
            ' Whether the file loads decides the format. Only an XmlException means "not XML", so
            ' other errors, such as a missing file, reach Main's handler.
            xd.Load(Filename)
            Return True
        Catch ex As XmlException
            Return False
        End Try
    End Function

    Private Function GetNewProductId(ByVal Filename As String) As String
        Dim pkg As Package = Package.Open(Filename, System.IO.FileAccess.Read)
        Try
            Dim part As PackagePart = pkg.GetPart(New Uri("Fenbetix.xml", UriKind.Relative))
            Dim xd As New XmlDocument
            xd.XmlResolver = Nothing
            xd.Load(part.GetStream)
            ' If no node matches, SelectSingleNode returns Nothing and InnerText throws, which
            ' sends Main to its support dialog.
            Return xd.SelectSingleNode("/FenbeTix/SettingGroups/PlanInfo[@ID='PlanInfo']/Setting[@ID='Product']/Value").InnerText

        Finally
            ' Closes the package on every path out, including a missing part or node.
            pkg.Close()
        End Try
    End Function

    Private Function GetOldProductId(ByVal Filename As String) As String
        Dim xd As New XmlDocument
        xd.XmlResolver = Nothing
        xd.Load(Filename)
        Return xd.SelectSingleNode("/fenbetix/othersettings/planinfo/setting[@id='EditionID']/value").InnerText
    End Function

End Module
