Imports System.Linq
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Renvetro.Core.Windows.Desktop.Fenbetix
Imports Xunit

''' <summary>
''' Runs the program to a new plan's desktop through the StartupTests helpers and checks the
''' Executive Summary topic page. It reads the HTML of that page's instructions pane, then clicks
''' the pane's Paste button and reads the topic's text. Both values are captured inside the step and
''' asserted once the desktop has closed.
''' </summary>
<Collection("Wizard windows")>
Public Class TopicInstructionsTests

    ' From the program's start: the new plan's topic page shows the topic's instructions and
    ' examples, and pasting the example adds it to the topic's text.
    <Fact>
    Public Sub TopicPageShowsInstructionsAndPastesTheExample()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Shown As String = Nothing, Text As String = Nothing
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       Dim Desktop = StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
                       If Desktop Is Nothing Then Return False
                       Dim Tree As TreeView = StartupTests.AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop).First().Controls.OfType(Of TreeView).First()
                       ' Nodes(1) is Introduction, and its first child is the 1.0 Executive
                       ' Summary topic.
                       Tree.SelectedNode = Tree.Nodes(1).Nodes(0)
                       Dim Page = CType(Desktop.CurrentView, Renvetro.Core.Editor.EditorPage)
                       Shown = Page.Instructions.InstructionsContent.Html
                       CType(Page.Instructions.Controls.Find("ToolStrip1", True)(0), ToolStrip).Items("ToolStripButtonPaste").PerformClick()
                       ' Read from the document's Topics data group straight after the paste, so
                       ' the example must already be in the topic's TextItem.
                       Text = CType(Desktop.DocumentContext.CurrentDocument.ContentModel.Data.DataGroups("Topics")("ExecutiveSummary"), Renvetro.Data.Fenbetix.TextItem).Text
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo)

        Assert.Contains("Summarize the plan", Shown)
        Assert.Contains("The bakery sells fresh bread", Text)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
