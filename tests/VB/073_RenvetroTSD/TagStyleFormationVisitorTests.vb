Imports Renvetro.TSD.Entity
Imports Xunit

Public Class TagStyleFormationVisitorTests

    ' A table width given in pixels stays 600 pixels wide.
    <Fact>
    Public Sub TableWidthInPixelsStaysPixels()
        Dim Doc As New StructuredTagDoc("<table width=""600px""><tr><td>x</td></tr></table>", New DocStyleEntity.DocStyle, New List(Of StyleClassEntity.StyleClass))
        Doc.Process()

        Dim Width = Doc.DocTreeTagInterpreter.Root.Children(0).Style.Width.Value
        Assert.Equal(Web.UI.WebControls.UnitType.Pixel, Width.Type)
        Assert.Equal(600.0, Width.Value)
    End Sub

    ' The document start forms no tag of its own.
    <Fact>
    Public Sub DocumentStartFormsNoTag()
        Dim TagFormation As New Renvetro.TSD.Visitor.StateToTagFormationVisitor
        Call New DocStateEntity.StartDocumentState("").Accept(TagFormation)
        Assert.Empty(TagFormation.DocTags)
    End Sub

End Class
