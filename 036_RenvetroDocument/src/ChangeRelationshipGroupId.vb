' Renames relationship group GroupId to NewId in the document's data, and does nothing when no
' group has that id.
Imports Renvetro.Data

Public Class ChangeRelationshipGroupId
    Implements IDocumentAction

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        With DocumentInfo.Document.ContentModel.Data
            If .RelationshipGroups.Contains(GroupId) = True Then
                Dim relationGroup = .RelationshipGroups(GroupId)
                .RelationshipGroups.ChangeID(relationGroup, NewId)
            End If
        End With
    End Sub

    Public GroupId As String
    Public NewId As String
End Class
