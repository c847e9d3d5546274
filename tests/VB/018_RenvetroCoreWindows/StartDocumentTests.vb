Imports System.Reflection
Imports System.Windows.Forms
Imports Renvetro.Core
Imports Renvetro.Core.Windows
Imports Xunit

''' <summary>
''' Builds a start screen with eight recent files and seven templates, shows it through Go, and
''' clicks one of its links from the Shown event. It then reads which choice the screen recorded.
''' Links are found by walking the control tree for the screen's two link subclasses. They are
''' clicked by calling LinkLabel's protected OnLinkClicked through reflection, as a mouse click
''' would. The sample test checks that a cancelled OpenSample request leaves the screen up, and that
''' a second, completed request ends it.
''' </summary>
<Collection("Wizard windows")>
Public Class StartDocumentTests

    Private Shared Function Links(Of T As LinkLabel)(ByVal Parent As Control) As List(Of T)
        Dim Found As New List(Of T)
        For Each Child As Control In Parent.Controls
            If TypeOf Child Is T Then Found.Add(DirectCast(Child, T))
            ' The search goes depth first through each parent's Controls, so the list keeps the
            ' screen's order and the indexes used below are stable.
            Found.AddRange(Links(Of T)(Child))
        Next
        Return Found
    End Function

    Private Shared Sub Click(ByVal Link As LinkLabel)
        ' This passes the label's first link, as a click on its text would; a label with no links
        ' would throw here.
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})
    End Sub

    ''' <summary>Shows the start screen as Application does and clicks the chosen link once it is up.</summary>
    Private Shared Function ShowAndClick(ByVal Screen As StartDocument, ByVal Choose As Func(Of StartDocument, LinkLabel)) As Boolean
        ' The handler is added before Go, so the click runs while the screen is showing.
        AddHandler Screen.Shown, Sub(s, e) Click(Choose(Screen))
        Return Screen.Go(Nothing)
    End Function

    Private Shared Function NewScreen() As StartDocument
        Dim Mru As New FileMRUList
        For i As Integer = 1 To 8
            ' The files are added oldest first, so plan8 is the newest entry.
            Mru.AddItem("/plans/plan" & i & ".pdx")
        Next
        Dim Templates As New List(Of Template)
        For i As Integer = 1 To 7
            Templates.Add(New Template With {.Name = "Template " & i, .Filename = "/templates/t" & i & ".pdtx"})
        Next
        Return New StartDocument With {.Mru = Mru, .Templates = Templates}
    End Function

    <Fact>
    Public Sub StartScreenListsRecentFilesAndTemplatesAndReturnsTheChoice()
        Using Screen = NewScreen()
            ' The six newest recent files are listed, newest first, by file name.
            Dim Recent = Links(Of StartDocument.MRULink)(Screen)
            ' Eight files were added but only six are shown: plan2 and plan1 are left out, and the
            ' path is cut to its file name.
            Assert.Equal({"plan8.pdx", "plan7.pdx", "plan6.pdx", "plan5.pdx", "plan4.pdx", "plan3.pdx"}, Recent.Select(Function(l) l.Text).ToArray())
            ' Seven templates were given; six links are shown.
            Assert.Equal(6, Links(Of StartDocument.TemplateLink)(Screen).Count)
            ' Index 1 is the second-newest file, plan7; its full path comes back in
            ' ExistingDocument.
            Assert.True(ShowAndClick(Screen, Function(s) Links(Of StartDocument.MRULink)(s)(1)))
            Assert.Equal(EnumStartupChoice.ExistingDocument, Screen.StartupChoice)
            Assert.Equal("/plans/plan7.pdx", Screen.ExistingDocument)
        End Using
        Using Screen = NewScreen()
            ' Template link 2 is the third template, so t3's file is chosen.
            Assert.True(ShowAndClick(Screen, Function(s) Links(Of StartDocument.TemplateLink)(s)(2)))
            Assert.Equal(EnumStartupChoice.NewDocument, Screen.StartupChoice)
            Assert.Equal("/templates/t3.pdtx", Screen.ChosenTemplate.Filename)
        End Using
    End Sub

    <Fact>
    Public Sub SampleLinkKeepsScreenOpenUntilASampleIsChosen()
        Using Screen = NewScreen()
            Dim Asked As Integer = 0
            AddHandler Screen.OpenSample, Sub(s, e)
                                              Asked += 1
                                              ' The first time the user leaves the sample browser without a sample.
                                              e.Cancel = (Asked = 1)
                                              e.Filename = "/samples/bakery.pdx"
                                          End Sub
            Dim SampleLink = Function(s As StartDocument) DirectCast(s.Controls.Find("LinkSamples", True)(0), LinkLabel)
            AddHandler Screen.Shown, Sub(s, e)
                                         Click(SampleLink(Screen))
                                         ' Handlers run in the order they were added, so this
                                         ' click and visibility check come before ShowAndClick's
                                         ' second click.
                                         Assert.True(Screen.Visible)
                                     End Sub
            Assert.True(ShowAndClick(Screen, SampleLink))
            ' The handler was asked once for each click.
            Assert.Equal(2, Asked)
            ' Application's startup treats this choice as a sample to open from the sample browser.
            Assert.Equal(EnumStartupChoice.SampleBrowser, Screen.StartupChoice)
            Assert.Equal("/samples/bakery.pdx", Screen.ExistingDocument)
        End Using
    End Sub
End Class
