' For each group id in this list, deletes that relationship group's persisted data and then
' removes the group from the document. Ids that are not present are skipped.
Imports Renvetro.Data

Public Class RemoveRelationshipGroups
    Inherits List(Of String)
    Implements IDocumentAction

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        With DocumentInfo.Document.ContentModel.Data.RelationshipGroups
            For Each relationGroupId As String In Me
                If .Contains(relationGroupId) = True Then
                    .Item(relationGroupId).RemovePersistedData()
                    .Remove(relationGroupId)
                End If
            Next
        End With
    End Sub
End Class
