Imports System.Drawing
Imports System.Windows.Forms
Imports ValnoLix.Windows.Forms
Imports Xunit

Public Class HTMLHelperTests

    <Fact>
    Public Sub SavedTextNamesImagesByBlobFileOnly()
        ' The first two images lie in the blob folder, one written with backslashes and one with
        ' forward slashes; both reduce to the bare file name, while the http image outside it
        ' keeps its src.
        Dim html As String = "<P><IMG id=RENVETRO://1 src=""file:///C:\Temp\blobs\1.png""><IMG src=""file:///C:/Temp/blobs/2.png""><IMG src=""http://host/x.png""></P>"

        Assert.Equal("<P><IMG id=RENVETRO://1 src=""1.png""><IMG src=""2.png""><IMG src=""http://host/x.png""></P>",
                     HTMLHelper.StripImgSRCTempPath(html, "C:\Temp\blobs"))
    End Sub

    <Fact>
    Public Sub SymbolChartPastesTheClickedCharacterInItsFont()
        Dim chart As New InsertSymbol
        ' No character has been chosen yet, so there is no HTML to paste.
        Assert.Null(chart.GetSymbolHTML())
        chart.Initialize(New FontFamily() {FontFamily.GenericSansSerif})
        Dim panel = chart.Controls.Find("Panel0", True)(0)

        ' One label for each character from 33 to 255.
        Assert.Equal(223, panel.Controls.Count)
        Dim label = panel.Controls.Cast(Of Label).First(Function(l) l.Text = "A")
        ' A click is simulated by calling the chart's select handler with the label as sender.
        chart.SelectEvent(label, EventArgs.Empty)
        Assert.Equal("<FONT face=""" & chart.bigFont.Name & """>A</FONT>", chart.GetSymbolHTML())
    End Sub

    ' Line spacing alone keeps the default 12pt after-spacing in the margin ahead of it.
    <Fact>
    Public Sub LineSpacingKeepsTheParagraphsSpacingAfter()
        Dim format As New ValnoLix.ParagraphFormat With {.LineSpacing = ValnoLix.ParagraphFormat.ParaLineSpacing.OnePointFiveSpacing}
        ' The margin runs top, sides, bottom, so the 12pt sits in the bottom place.
        Assert.Equal("<P style=""MARGIN: 0in 0in 12pt; LINE-HEIGHT: 150%"">", format.CreateHTMLTag())
    End Sub

End Class
