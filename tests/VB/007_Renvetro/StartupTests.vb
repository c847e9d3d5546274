Imports System.Configuration
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

<Collection("Wizard windows")>
Public Class StartupTests

    Private Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible AndAlso Not f.InvokeRequired)
    End Function

    Private Shared Function AllControls(Of T As Control)(ByVal Parent As Control) As IEnumerable(Of T)
        Return Parent.Controls.Cast(Of Control).SelectMany(Function(c) If(TypeOf c Is T, {DirectCast(c, T)}, AllControls(Of T)(c)))
    End Function

    Private Shared Function Texts(ByVal Nodes As TreeNodeCollection) As IEnumerable(Of String)
        Return Nodes.Cast(Of TreeNode).SelectMany(Function(n) {n.Text}.Concat(Texts(n.Nodes)))
    End Function

    ' P1 and J1: the program's start, as its users run it, with the product's resources as it
    ' embeds them: the trial's activation gate passed with Later, the start screen's template
    ' chosen, and the desktop shown with the new plan's outline.
    <Fact>
    Public Sub ProgramStartsOnItsTrialAndOpensANewPlanOnTheDesktop()
        ' A fresh profile: no free run used and no user settings saved yet.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        For Each Saved As String In Directory.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "user.config", SearchOption.AllDirectories)
            If Saved.Contains(GetType(StartupTests).Assembly.GetName().Name) Then File.Delete(Saved)
        Next
        Dim Program As Assembly = Assembly.Load("Renvetro")
        ' A user who has answered the first-run questions, with no update check or usage logs.
        Dim Settings = CType(GetType(Renvetro.Core.Windows.Application).Assembly.GetType("Renvetro.Core.Windows.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        Settings("PromptForUpdate") = False
        Settings("RanOnce") = True
        Settings("UpdateEnabled") = False
        Settings("CdiEnabled") = False
        Settings("OpenFile") = ""

        Dim Outline As String() = Nothing, LaterText As String = Nothing, Page As Object = Nothing
        Dim Activation = Function() OpenForm(Of Renvetro.Activation.ActivationWindow)()
        Using ActivatorTests.Script(
                  Function()
                      If Activation() Is Nothing OrElse ActivatorTests.Find(Of Renvetro.Activation.Intro)(Activation()) Is Nothing Then Return False
                      ActivatorTests.Find(Of Renvetro.Activation.Intro)(Activation()).SelectedKey = "Later"
                      Return ActivatorTests.Click(Activation(), "Next >")
                  End Function,
                  Function()
                      If ActivatorTests.Find(Of Renvetro.Activation.Later)(Activation()) Is Nothing Then Return False
                      LaterText = ActivatorTests.Find(Of Renvetro.Activation.Later)(Activation()).Controls("LabelHeader").Text
                      Return ActivatorTests.Click(Activation(), "Finish")
                  End Function,
                  Function()
                      Dim Start = OpenForm(Of Renvetro.Core.Windows.StartDocument)()
                      If Start Is Nothing Then Return False
                      Dim Link = AllControls(Of Renvetro.Core.Windows.StartDocument.TemplateLink)(Start).First()
                      Start.BeginInvoke(New MethodInvoker(Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})))
                      Return True
                  End Function,
                  Function()
                      Dim Desktop = OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
                      If Desktop Is Nothing Then Return False
                      Dim Tree As TreeView = AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop).First().Controls.OfType(Of TreeView).First()
                      Outline = Texts(Tree.Nodes).ToArray()
                      ' A section chosen in the outline opens on its page from the product's views.
                      Tree.SelectedNode = Tree.Nodes(1)
                      Page = Desktop.CurrentView
                      Application.ExitThread()
                      Return True
                  End Function)
            Program.GetType("Startup").GetMethod("Main").Invoke(Nothing, {New String() {}})
        End Using

        Assert.Contains("will run 10 more times", LaterText)
        Assert.Equal({"Table of Contents", "Introduction", "1.0 Executive Summary", "Plan Body", "Appendix"}, Outline)
        Dim Section = Assert.IsType(Of Renvetro.Core.Editor.EditorPage)(Page)
        Assert.IsType(Of Renvetro.Data.Sections.Windows.Forms.SectionEditor)(Section.Editor)
        Assert.Equal("Introduction", CType(Section.DataItem, Renvetro.Data.PlanItem).Title)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
