Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Entity.DocTreeTagEntity
Imports Xunit

Public Class DocTreeTagInterpreterTests

    ' A left-aligned image becomes a table in its place, with the text that follows it beside the
    ' image; the text before it stays first.
    <Fact>
    Public Sub AlignedImageTableKeepsTheTextInOrder()
        Dim Doc As New StructuredTagDoc("<p>before<img src=""a.png"" align=""left"">after</p>", New DocStyleEntity.DocStyle, New List(Of StyleClassEntity.StyleClass))
        Doc.Process()

        Dim P As DocTreeTag = Doc.DocTreeTagInterpreter.Root.Children(0)
        Dim Before As DocTreeTag = P.Children(0), Row As DocTreeTag = P.Children(1).Children(0)
        Dim After As DocTreeTag = Row.Children(1).Children(0)
        Assert.Equal("before", Before.PreDocTag.DocStates(0).MatchContent)
        Assert.IsType(Of ImageDocTreeTag)(Row.Children(0).Children(0))
        Assert.Equal("after", After.PreDocTag.DocStates(0).MatchContent)
    End Sub

End Class
