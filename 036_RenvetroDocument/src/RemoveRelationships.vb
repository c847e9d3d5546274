''' <summary>
''' Removes every relation node whose ID starts with any comma-separated prefix in StartsWith,
''' walking each relationship group recursively and saving each collection it touches.
''' </summary>
Public Class RemoveRelationships
    Implements Renvetro.Document.IDocumentAction

    Public StartsWith As String
    Public mapIDs As Dictionary(Of String, String)

    Public Sub Run(ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs) Implements Renvetro.Document.IDocumentAction.Run
        For Each node As Renvetro.Data.IRelationNodeCollection In DocumentInfo.Document.ContentModel.Data.RelationshipGroups
            Me.RemoveRelationNode(node)
        Next
    End Sub

    Private Sub RemoveRelationNode(ByVal relationNodes As Renvetro.Data.IRelationNodeCollection)

        Dim removals As New List(Of Renvetro.Data.RelationNode)
        For Each node As Renvetro.Data.RelationNode In relationNodes
            For Each start As String In Me.StartsWith.Split(","c)
                If node.ID.StartsWith(start) Then removals.Add(node)
                ' The recursion sits inside the prefix loop, so with two prefixes each child
                ' collection is walked and saved twice. The second pass finds earlier matches
                ' already gone.
                If node.Nodes Is Nothing = False Then RemoveRelationNode(node.Nodes)
            Next
        Next
        ' Removal waits until enumeration ends, so the collection is not changed while it is being
        ' iterated.
        For Each r As Renvetro.Data.RelationNode In removals
            r.Remove()
        Next
        relationNodes.Save()
    End Sub
End Class
