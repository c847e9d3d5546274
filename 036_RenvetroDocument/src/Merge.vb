' Replaces the document's content model with NewContentModel and carries the old data across.
' Groups named in RemoveGroups are first dropped from the old data. The old data is then merged
' into the new model, and an expert model is initialized only when the new model had none before
' the merge.
Imports Renvetro.Data

Public Class Merge
    Implements IDocumentAction

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        Dim hadExpertModel As Boolean = NewContentModel.ExpertModel Is Nothing = False

        If Me.RemoveGroups IsNot Nothing Then
            For Each groupID In Me.RemoveGroups
                With DocumentInfo.Document.ContentModel.Data.DataGroups
                    If .Contains(groupID) = True Then
                        .Remove(groupID)
                    End If
                End With
            Next
        End If

        NewContentModel.Data.Merge(DocumentInfo.Document.ContentModel.Data)
        If hadExpertModel = False Then
            NewContentModel.InitializeExpertModel()
        End If

        DocumentInfo.Document.ContentModel = NewContentModel
    End Sub

    Public RemoveGroups As List(Of String)
    Public NewContentModel As ContentModel
End Class
