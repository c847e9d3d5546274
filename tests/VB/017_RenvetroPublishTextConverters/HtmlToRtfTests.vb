' Checks that the converter writes HTML text as RTF in the font it was given, and returns Nothing
' when the HTML holds only spaces and a break.
Imports Renvetro.Publish.TextConverters
Imports Xunit

Public Class HtmlToRtfTests

    <Fact>
    Public Sub HtmlBecomesRtfInTheDefaultFont()
        Dim Converter As New HTMLtoRTF(New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 12, Drawing.FontStyle.Bold))
        Dim Rtf = Converter.Convert("<P>Costs {net} <EM>caf&eacute;</EM></P><UL><LI>one</LI></UL>")
        Assert.StartsWith("{\rtf1", Rtf)
        ' The bold 12-point font shows as \b and \fs24, since RTF gives sizes in half-points; the
        ' braces in the text come out escaped.
        Assert.Contains("{\b\f1\fs24 Costs \{net\}}", Rtf)
        Assert.Contains("\b\i\f1\fs24  caf\u233?}", Rtf)
        Assert.Contains("\bullet\tab {\b\f1\fs24 one}", Rtf)
    End Sub

    <Fact>
    Public Sub HtmlWithoutTextGivesNothing()
        Assert.Null(New HTMLtoRTF().Convert("<p> <br> </p>"))
    End Sub

End Class
