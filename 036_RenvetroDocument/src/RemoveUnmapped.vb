' Compares the document's data with a reference ContentModel. An item is unmapped when the
' reference lacks its group or its id, except plan items the user added. For each unmapped item,
' the relation node with the same group/id in the document type's relationship group passes each
' of its children to InsertAfter on itself. The relations are then saved, and only after that are
' the unmapped items removed.
Imports Renvetro.Data

Public Class RemoveUnmapped
    Implements Renvetro.Document.IDocumentAction

    Public ContentModel As Renvetro.Data.ContentModel

    Public Sub Run(ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs) Implements Renvetro.Document.IDocumentAction.Run
        Dim unmapped As New List(Of Renvetro.Data.IDataItem)
        Dim groupId As String, factId As String

        For Each group As Renvetro.Data.IDataItemCollection In DocumentInfo.Document.ContentModel.Data.DataGroups
            groupId = group.ID
            For Each fact As Renvetro.Data.IDataItem In group
                factId = fact.ID
                ' OrElse makes sure the reference group is indexed only when it exists. An item
                ' counts as unmapped when the reference group's lookup for its id yields Nothing.
                If Not Me.ContentModel.Data.DataGroups.Contains(groupId) OrElse Me.ContentModel.Data.DataGroups(groupId)(factId) Is Nothing Then
                    ' The empty Then branch keeps user-added plan items out of the unmapped list.
                    If TypeOf fact Is Renvetro.Data.PlanItem AndAlso CType(fact, Renvetro.Data.PlanItem).IsUserAdded = True Then
                    Else
                        unmapped.Add(fact)
                    End If
                End If
            Next
        Next
        Dim data As Renvetro.Data.Data = DocumentInfo.Document.ContentModel.Data
        ' The "DocumentType" setting in PlanSettings names the relationship group to use. The cast
        ' needs a NameValueItem whose Value is a String.
        Dim documentType As String = DirectCast(CType(data.SettingGroups.Item("PlanSettings").Item("DocumentType"), NameValueItem).Value, String)
        Dim Relations As Renvetro.Data.IRelationNodeCollection = data.RelationshipGroups.Item(documentType)
        data = Nothing

        Dim startPoint As Renvetro.Data.RelationNode
        For Each u As Renvetro.Data.IDataItem In unmapped
            ' The long ID joins group and item ids, for example "Tasks/T1" for item T1 in group
            ' Tasks.
            startPoint = Relations.SelectSingleNodeByLongID(u.DataGroup.ID & "/" & u.ID)
            If startPoint Is Nothing = False Then
                ' The children are copied to a list first, so the loop does not enumerate
                ' startPoint.Nodes while InsertAfter reworks the tree.
                Dim children As New List(Of Renvetro.Data.RelationNode)
                For Each childNode As Renvetro.Data.RelationNode In startPoint.Nodes
                    children.Add(childNode)
                Next
                For Each childNode As Renvetro.Data.RelationNode In children
                    startPoint.InsertAfter(childNode, True)
                Next
            End If
        Next
        ' Relations are saved once, after all moves and before any item is removed.
        Relations.Save()

        For Each unmappedItem As IDataItem In unmapped
            unmappedItem.Remove()
        Next
    End Sub
End Class
