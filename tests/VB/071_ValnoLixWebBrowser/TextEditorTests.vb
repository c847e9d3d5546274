Imports System.Windows.Forms
Imports Renvetro.Views
Imports ValnoLix.WebBrowser
Imports Xunit

Public Class TextEditorTests

    <Fact>
    Public Sub ToolbarAndContextMenuItemsRunTheEditorsOwnCommands()
        Dim editor As New ValnoLix.WebBrowser.Windows.Forms.TextEditor
        Dim strips As List(Of ToolStrip) = New ValnoLix.Windows.Forms.ToolStripFactory().GetDefaultToolStrips()
        Dim menu As ContextMenuStrip = New ValnoLix.Windows.Forms.ContextMenuFactory().GetDefaultContextMenus()(0)

        Dim items As New List(Of ToolStripItem)
        For Each strip As ToolStrip In strips
            items.AddRange(strip.Items.Cast(Of ToolStripItem))
        Next
        For Each item As ToolStripItem In menu.Items
            items.Add(item)
            If TypeOf item Is ToolStripMenuItem Then items.AddRange(CType(item, ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem))
        Next

        ' Show HTML is the source view that the text editor controller adds; spell check and
        ' thesaurus come from the spelling part.
        Dim fromElsewhere = {"rawHTMLEditor", "spellcheck", "thesaurus"}
        Dim tags = items.Where(Function(i) i.Tag IsNot Nothing AndAlso Not fromElsewhere.Contains(CStr(i.Tag))).Select(Function(i) CStr(i.Tag)).ToList()
        Assert.Contains("insertSymbol", tags)
        Assert.Contains("deleteColumn", tags)
        Assert.True(items.OfType(Of ToolStripButton).All(Function(b) b.Image IsNot Nothing))
        For Each tag As String In tags
            Assert.True(editor.Commands.Contains(tag), tag)
            Assert.IsNotType(Of NullCommand)(editor.Commands(tag))
        Next
        Assert.IsType(Of WebBrowserZoomCommand)(editor.Commands("zoom"))
        Assert.IsType(Of WebBrowserPasteSpecialCommand)(editor.Commands("pasteSpecial"))
    End Sub

    <Fact>
    Public Sub ParagraphDialogRewritesTheParagraphWithItsFormat()
        Dim format = WebBrowserFormatParagraphCommand.ReadParagraphFormat("center", "MARGIN: 6pt 0in 12pt; LINE-HEIGHT: 150%")
        Assert.Equal("<P style=""MARGIN: 6pt 0in 12pt; LINE-HEIGHT: 150%"" align=""center"">Text</P>",
                     WebBrowserFormatParagraphCommand.CreateParagraphHTML(format, "Text"))

        ' Units are dropped and half points round to even; double spacing keeps a margin ahead of it.
        format = WebBrowserFormatParagraphCommand.ReadParagraphFormat("right", "MARGIN: 7.5pt 0in 0pt; LINE-HEIGHT: 200%")
        Assert.Equal("<P style=""MARGIN: 8pt 0in 0pt; LINE-HEIGHT: 200%"" align=""right"">", format.CreateHTMLTag())

        ' A plain paragraph keeps a bare tag.
        Assert.Equal("<P>", WebBrowserFormatParagraphCommand.ReadParagraphFormat("", "").CreateHTMLTag())
    End Sub

    ' A zoom level chosen before a page is loaded is kept for it.
    <Fact>
    Public Sub ZoomIsKeptWhileNoPageIsLoaded()
        Using browser As New WebBrowser
            Dim zoom As New WebBrowserZoomCommand("zoom", "zoom", browser)
            zoom.Execute("150%")
            Assert.Equal("150%", zoom.Value())
        End Using
    End Sub

    <Fact>
    Public Sub FontSizeBoxPointsMapToTheSevenHTMLSizes()
        Assert.Equal({1, 1, 2, 3, 4, 4, 5, 6, 7, 7}, {6, 8, 10, 12, 14, 16, 18, 24, 36, 72}.Select(Function(pt) WebBrowserFontSizeCommand.GetHTMLSize(pt)).ToArray())
    End Sub

    ' The editor's Find and Replace is the plan's own, on the editor's browser; replace-all
    ' rewrites a topic's HTML, which it computes without the browser.
    <Fact>
    Public Sub FindAndReplaceOfTheEditorReplacesInTheTopicsHtml()
        Dim editor As New ValnoLix.WebBrowser.Windows.Forms.TextEditor
        Dim replace = Assert.IsType(Of Renvetro.FindAndReplace.FindAndReplaceCommand)(editor.Commands("findAndReplace"))
        Dim topic As New Renvetro.Data.Fenbetix.TextItem With {.Text = "<p>Our cat sat on a cat.</p>"}
        replace.FindText = "cat"
        replace.ReplacementText = "dog"
        replace.UseReplaceAll = True
        replace.ProcessNode(New Renvetro.Data.OutlineNode With {.CachedDataItem = topic})
        Assert.Equal("<p>Our dog sat on a dog.</p>", topic.Text)
    End Sub

End Class
