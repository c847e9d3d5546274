Imports Renvetro.Resources
Imports Xunit

Public Class ResourcesTests

    <Fact>
    Public Sub UrnIsFoundInALaterGroup()
        Dim resources As New Resources.Resources
        ' The stores are added as two separate groups, so the stream below has to be found across
        ' groups.
        resources.Add(New List(Of IResourceStore) From {New ResourceStore_Assembly(GetType(Resources.Resources).Assembly)})
        resources.Add(New List(Of IResourceStore) From {New ResourceStore_Assembly(GetType(ResourcesTests).Assembly)})

        Using reader As New System.Resources.ResourceReader(resources.GetStream("Lookup.resources"))
            Dim entry As IDictionaryEnumerator = reader.GetEnumerator()
            ' Only the first entry of the resource file is read, and it must hold "Hello".
            entry.MoveNext()
            Assert.Equal("Hello", entry.Value)
        End Using
        Assert.False(resources.Exists("Missing.xml"))
        ' A missing URN raises the exception rather than returning Nothing, and the exception
        ' carries the URN asked for.
        Dim missing = Assert.Throws(Of ResourceUrnNotFoundException)(Function() resources.GetResourceXml("Missing.xml"))
        Assert.Equal("Missing.xml", missing.Urn)
    End Sub

    <Fact>
    Public Sub UrnIsNotFoundWithoutStores()
        ' With no store groups added at all, the same exception comes back.
        Dim missing = Assert.Throws(Of ResourceUrnNotFoundException)(Function() New Resources.Resources().GetResourceXml("Missing.xml"))
        Assert.Equal("Missing.xml", missing.Urn)
    End Sub

End Class
