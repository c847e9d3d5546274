Imports Renvetro.TSD.Adapters
Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Entity.DocTreeTagEntity
Imports Renvetro.TSD.Interpreter
Imports Xunit

Public Class StyledTreeTests

    ' As publishing joins it: the style sheet read into classes, "body" applied to the base style,
    ' then the topic HTML built into a tree whose nodes carry the resolved styles.
    <Fact>
    Public Sub HtmlAndCssBecomeAStyledTree()
        ' After Interpret, Classes(0) is taken as the body rule, the first rule written in the
        ' sheet, and Classes as a whole is handed to the document so that class="note" can be
        ' resolved.
        Dim Sheet As New DocStyleInterpreter("body { font-size: 12pt; color: #008000; } .note { color: #ff0000; font-weight: bold; }", False)
        Sheet.Interpret()
        Dim BaseStyle As New DocStyleEntity.DocStyle
        Dim Body As New StyleClassAdapter(Sheet.Classes(0), BaseStyle)
        ' Adapt copies the body rule onto BaseStyle, so text with no class of its own is expected
        ' at 12pt and green: #008000 is ARGB 0,128,0, as compared below.
        Body.Adapt()

        Dim Doc As New StructuredTagDoc("<p>Plain <span class=""note"">noted</span></p><ul><li>one</li></ul>", BaseStyle, Sheet.Classes)
        Doc.Process()

        ' The p is the root's first child. Inside it, Children(0) is the text "Plain " and
        ' Children(1) is the span, whose own first child is the text "noted".
        Dim P As DocTreeTag = Doc.DocTreeTagInterpreter.Root.Children(0)
        Assert.Equal("p", P.Name)
        Dim Plain = P.Children(0), Noted = P.Children(1).Children(0)
        Assert.Equal(Drawing.Color.FromArgb(0, 128, 0).ToArgb, Plain.Style.TextColor.Value.ToArgb)
        Assert.Equal(12.0, Plain.Style.FontSize.Value.Value)
        Assert.False(Plain.Style.FontBold.Value)
        ' The .note colour replaces the body's green, and its bold reaches the span's text.
        Assert.Equal(Drawing.Color.Red.ToArgb, Noted.Style.TextColor.Value.ToArgb)
        Assert.True(Noted.Style.FontBold.Value)
        ' The ul follows the p as the root's second child.
        Assert.IsType(Of ListDocTreeTagEntity.UnOrderedListDocTreeTag)(Doc.DocTreeTagInterpreter.Root.Children(1))
    End Sub

    ''' <summary>
    ''' Without a base style, the class style still reaches the span's text, three levels down: p,
    ''' span, then the text.
    ''' </summary>
    <Fact>
    Public Sub ClassesGivenWithoutABaseStyleStillApply()
        Dim Sheet As New DocStyleInterpreter(".note { font-weight: bold; }", False)
        Sheet.Interpret()

        ' This overload takes only the classes.
        Dim Doc As New StructuredTagDoc("<p><span class=""note"">noted</span></p>", Sheet.Classes)
        Doc.Process()

        Assert.True(Doc.DocTreeTagInterpreter.Root.Children(0).Children(0).Children(0).Style.FontBold.Value)
    End Sub

End Class
