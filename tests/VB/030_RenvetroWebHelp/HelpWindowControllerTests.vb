Imports System.IO
Imports System.Windows.Forms
Imports Renvetro.Core.HelpSystem
Imports Renvetro.WebHelp
Imports Xunit

Public Class HelpWindowControllerTests

    <Fact>
    Public Sub ContentsSearchIndexAndTopicShareOneHelpWindowOverTheAskingWindow()
        Dim local As String = Path.GetTempFileName()
        ' The local URL is an empty temp file, which is deleted at the end.
        Dim controller As New HelpWindowController With {.Title = "Planner Help", .LocalUrl = local, .RemoteUrl = "http://127.0.0.1:1/help_csh.htm"}
        Dim help As IHelpSystem = controller
        Using owner As New Form
            owner.Show()
            help.ShowContents(owner)
            Dim window As Form = controller.HelpWindow
            Assert.True(window.Visible)
            ' The help window is owned by the form that asked for it.
            Assert.Same(owner, window.Owner)
            Assert.Equal("Planner Help", window.Text)

            help.ShowFind(owner)
            help.ShowIndex(owner)
            help.ShowTopic("Tools_Template_Manager", owner)
            ' Contents, Find, Index and Topic all reuse the one window.
            Assert.Same(window, controller.HelpWindow)

            ' Closing the window lets the next call build a new one.
            window.Close()
            ' HelpWindow reads Nothing once the window has closed.
            Assert.Null(controller.HelpWindow)
            ' A call without an owner still builds a new window.
            help.ShowTopic("Tools_Template_Manager", Nothing)
            Assert.NotSame(window, controller.HelpWindow)
            controller.HelpWindow.Close()
        End Using
        File.Delete(local)
    End Sub

End Class
