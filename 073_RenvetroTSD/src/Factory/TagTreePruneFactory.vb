' Prunes a parsed tag tree. The strategy's content is parsed and its tree root is cloned. A pruner
' visitor then walks the clone in pre-order, one pass after another, and each pass lifts the
' children of the one tag the visitor reports into that tag's place. The loop ends when a pass
' reports no tag, and the clone is left in ResultRoot.
Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Entity.DocTreeTagEntity
Imports Renvetro.TSD.Visitor
Imports Renvetro.TSD.Strategy
Imports Renvetro.TSD.Entity.DocComponentEntity

Namespace Factory

    Public Class TagTreePruneFactory
        Public Sub Execute(ByVal tagTreePruneStrategy As TagTreePruneStrategy)
            Dim currentRoot As DocTreeTag
            Dim stDoc As New StructuredTagDoc(tagTreePruneStrategy.Content)

            stDoc.Process()

            currentRoot = stDoc.DocTreeTagInterpreter.Root.Clone()

            While (True)
                Dim ttpvTreeTagVisitor As New TreeTagPrunerVisitor(tagTreePruneStrategy.ExclusionTags, currentRoot)
                Dim docCompEnumerator As New DocComponentEnumerator.PreOrderEnumerator(currentRoot)
                While docCompEnumerator.MoveNext()
                    ' Exceptions from one node's Accept are swallowed so that the walk goes on to
                    ' the next node.
                    Try
                        docCompEnumerator.Current.Accept(ttpvTreeTagVisitor)
                    Catch ex As Exception
                    End Try
                End While

                If Not ttpvTreeTagVisitor.RandomExclusionTag Is Nothing Then
                    Dim rndTag As DocTreeTag = ttpvTreeTagVisitor.RandomExclusionTag
                    If Not rndTag.Parent Is Nothing Then
                        Dim indexPoint As Integer = rndTag.Parent.Children.IndexOf(rndTag)
                        For Each childTag As DocTreeTag In rndTag.Children
                            ' With the tag at index 2 holding children A and B, A is inserted at 2
                            ' and B at 3. That pushes the tag to 4 before it is removed, so the
                            ' children keep their order in its place.
                            rndTag.Parent.Children.Insert(indexPoint + rndTag.Children.IndexOf(childTag), childTag)
                        Next
                        rndTag.Parent.Children.Remove(rndTag)

                    End If
                    rndTag = Nothing

                Else
                    Exit While
                End If
            End While

            tagTreePruneStrategy.ResultRoot = currentRoot

        End Sub
    End Class

End Namespace
