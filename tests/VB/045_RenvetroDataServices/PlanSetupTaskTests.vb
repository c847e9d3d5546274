Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

<Collection("Wizard windows")>
Public Class PlanSetupTaskTests

    Private Shared Function Desktop() As Renvetro.Core.Windows.Desktop.Desktop
        Return StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
    End Function

    Private Shared Function NextTask() As Boolean
        Dim Button = StartupTests.AllControls(Of ToolStrip)(Desktop()).SelectMany(Function(t) t.Items.OfType(Of ToolStripItem)).First(Function(i) i.Name = "NextToolStripButton")
        Desktop().BeginInvoke(New MethodInvoker(AddressOf Button.PerformClick))
        Return True
    End Function

    ' From the program's start: Next from Home shows the Plan Setup task with the
    ' plan's title; the title typed there is kept in the plan's settings when the task is passed.
    <Fact>
    Public Sub PlanSetupTaskShowsAndKeepsThePlansSetting()
        ' The activation key is removed before the run and again after it, and passing False means
        ' a key that is already absent raises no error.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Title As Renvetro.Data.SettingItemQualify = Nothing, Shown As String = Nothing
        ' Each step function returns False while the window or view it expects is not yet showing,
        ' and does its work and returns True once it is.
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function() Desktop() IsNot Nothing AndAlso NextTask(),
                   Function()
                       ' This step acts only once the current view is a text box: it reads the
                       ' title label first, types the plan's title, then presses Next.
                       If Not TypeOf Desktop().CurrentView Is Renvetro.Views.Common.TextBox Then Return False
                       Shown = Desktop().Controls.Find("LabelTitle", True)(0).Text
                       CType(Desktop().CurrentView, Renvetro.Views.Common.TextBox).Value = "Acme Bakery"
                       Return NextTask()
                   End Function,
                   Function()
                       ' A current view that is no longer the text box means the task has been
                       ' passed, so the title is read from the plan's PlanSettings group.
                       If TypeOf Desktop().CurrentView Is Renvetro.Views.Common.TextBox Then Return False
                       Title = CType(Desktop().DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups("PlanSettings")("Title"), Renvetro.Data.SettingItemQualify)
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo)

        Assert.Equal("Plan Setup", Shown)
        Assert.Equal("Acme Bakery", Title.Value)
        ' IsModified shows that the typed text was stored in the setting, not only shown in the
        ' view.
        Assert.True(Title.IsModified)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
