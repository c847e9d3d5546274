Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Entity.DocComponentEntity.DocComponentEnumerator
Imports Renvetro.TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity
Imports Xunit

Public Class ListDocTreeTagTests

    ' A bulleted list nested in an item of another, as the editor writes it, gets the second bullet.
    <Fact>
    Public Sub NestedUnorderedListGetsTheSecondLevelBullet()
        Dim Doc As New StructuredTagDoc("<ul><li>one<ul><li>two</li></ul></li></ul>")
        Doc.Process()
        Dim Tokens As New List(Of ListTokenType)
        Dim Walk As New PreOrderEnumerator(Doc.DocTreeTagInterpreter.Root)
        While Walk.MoveNext
            If TypeOf Walk.Current Is UnOrderedListDocTreeTag Then Tokens.Add(CType(Walk.Current, UnOrderedListDocTreeTag).Token)
        End While
        Assert.Equal({ListTokenType.Circle_Closed, ListTokenType.Circle_Open}, Tokens.ToArray)
    End Sub

End Class
