Imports System.Linq
Imports Renvetro.Data
Imports Renvetro.Data.Sections
Imports Xunit

Public Class EnumListTests

    ' The lists of the Printing options' General page (page breaking, orientation,
    ' table view) are labelled from the library's own resources, one entry per member.
    <Fact>
    Public Sub PrintingChoicesAreListedWithTheirLabels()
        Dim Labels = Function(e As System.Enum) ConvertEnumForBinding.CreateList(e).Select(Function(v) v.DisplayText).ToArray()
        Assert.Equal({"None", "Chapter page breaks", "Item page breaks"}, Labels(PublishPageBreaking.None))
        Assert.Equal({"Portrait", "Landscape"}, Labels(PageSetup.Orientation.Portrait))
        Assert.Equal(4, Labels(PublishTableView.PlanBody).Count(Function(t) Not String.IsNullOrEmpty(t)))
    End Sub

End Class
