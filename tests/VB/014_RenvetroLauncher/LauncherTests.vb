Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Renvetro.Packaging
Imports Xunit

<Collection("Wizard windows")>
Public Class LauncherTests

    Private Shared ReadOnly Launcher As String = Assembly.Load("Renvetro.Launcher").Location

    <Fact>
    Public Sub OldAndPackagedPlansStartTheProgramRegisteredForTheirProduct()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(Folder)
        Dim Product As String = "LauncherTest" & Guid.NewGuid().ToString("N")
        ' The program registered for the product: a script that writes down the file it is given.
        Dim Script As String = Path.Combine(Folder, "program.sh")
        Dim Record As String = Path.Combine(Folder, "started.txt")
        File.WriteAllText(Script, "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & Record & """" & vbLf)
        Process.Start("chmod", "+x """ & Script & """").WaitForExit()
        Dim KeyPath As String = "Software\Contoso Labs\CoreX\" & Product.ToLower
        Using Key As RegistryKey = Registry.LocalMachine.CreateSubKey(KeyPath)
            Key.SetValue("CommandLine", Script)
            ' Mono writes its registry to disk a while later; the launcher reads it from there at once.
            Key.Flush()
        End Using
        Try
            Dim OldPlan As String = Path.Combine(Folder, "old plan.bpd")
            File.WriteAllText(OldPlan, "<fenbetix><othersettings><planinfo><setting id=""EditionID""><value>" & Product & "</value></setting></planinfo></othersettings></fenbetix>")
            Dim NewPlan As String = Path.Combine(Folder, "new plan.bpdx")
            Dim Pkg As Package = Package.Open(NewPlan, FileAccess.Write)
            Using Writer As New StreamWriter(Pkg.CreatePart(New Uri("Fenbetix.xml", UriKind.Relative), "text/xml").GetStream())
                Writer.Write("<FenbeTix><SettingGroups><PlanInfo ID=""PlanInfo""><Setting ID=""Product""><Value>" & Product & "</Value></Setting></PlanInfo></SettingGroups></FenbeTix>")
            End Using
            Pkg.Close()

            For Each Plan As String In {OldPlan, NewPlan}
                Using Run As Process = Process.Start(New ProcessStartInfo("mono", """" & Launcher & """ """ & Plan & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
                    ' A launcher that fails waits on its error box: end it, and fail.
                    Dim Exited As Boolean = Run.WaitForExit(30000)
                    If Not Exited Then Run.Kill()
                    Assert.True(Exited)
                End Using
            Next
            Dim Deadline As Date = Date.Now.AddSeconds(10)
            While (Not File.Exists(Record) OrElse File.ReadAllLines(Record).Length < 2) AndAlso Date.Now < Deadline
                Threading.Thread.Sleep(100)
            End While
            Assert.Equal({OldPlan, NewPlan}, File.ReadAllLines(Record).OrderByDescending(Function(l) l.Contains("old")))
        Finally
            Registry.LocalMachine.DeleteSubKeyTree(KeyPath, False)
            Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub AFileItCannotReadOffersTheSupportPage()
        Dim Caption As String = Nothing
        Using ActivatorTests.Script(
            Function()
                Dim Box As Form = ActivatorTests.MessageBox()
                If Box Is Nothing Then Return False
                Caption = Box.Text
                Box.Close()
                Return True
            End Function)

            ' In the test process the launcher's first argument is the test assembly, no plan: it
            ' takes the path that a missing file takes. Closing the box declines the page.
            Assembly.Load("Renvetro.Launcher").GetType("Renvetro.Launcher.Startup").GetMethod("Main").Invoke(Nothing, Nothing)
        End Using

        ' The support page is offered in the launcher's "Open File" box.
        Assert.Equal("Open File", Caption)
    End Sub

End Class
