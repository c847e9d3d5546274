''' <summary>
''' Renames data items and repairs relationship nodes using MapIDs, which maps item ids to long ids.
''' Each mapped item found across all groups is removed, given the ID parsed from its long id, and
''' saved. Plan items also lose their qualifiers. Every relationship group is then walked
''' recursively. A mapped node gets the new LongID when it differs. Any other node is collected for
''' removal if its group holds no item with its ID. Removals happen after each level's loop, so
''' nothing changes during enumeration, and each level is saved.
''' </summary>
Public Class PlanItemIds
    Implements IDocumentAction


    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        ConvertIDs(DocumentInfo.Document.ContentModel)
    End Sub

    Private Sub ConvertIDs(ByVal CurrentPlan As Renvetro.Data.ContentModel)
        Dim allGroups = CurrentPlan.Data.DataGroups(Renvetro.Data.DataGroupsUnion.ALLGROUPS)
        Dim dataItem As Renvetro.Data.IDataItem
        For Each Map In MapIDs
            dataItem = allGroups(Map.Key)
            If dataItem IsNot Nothing Then
                dataItem.Remove()
                Dim idInfo As New Renvetro.Fact.ParseLongID(Map.Value)
                dataItem.ID = idInfo.ID
                If TypeOf (dataItem) Is Renvetro.Data.PlanItem Then
                    CType(dataItem, Renvetro.Data.PlanItem).Qualifiers = Nothing
                    CType(dataItem, Renvetro.Data.PlanItem).Save(False)
                Else
                    CType(dataItem, Renvetro.Fact.IEditableFact).Save()
                End If
            End If
        Next

        For Each groupRelations In CurrentPlan.Data.RelationshipGroups
            UpdateRelationNodeIDs(CurrentPlan, groupRelations, MapIDs)
            groupRelations.Save()
        Next
    End Sub

    Private Sub UpdateRelationNodeIDs(ByVal CurrentPlan As Renvetro.Data.ContentModel, ByVal relationNodes As Renvetro.Data.IRelationNodeCollection, ByVal idMap As IDictionary(Of String, String))
        Dim NodesToRemove As New List(Of Renvetro.Data.RelationNode)()

        For Each relationNode As Renvetro.Data.RelationNode In relationNodes
            If idMap.ContainsKey(relationNode.ID) = True AndAlso relationNode.LongID <> idMap(relationNode.ID) Then
                relationNode.LongID = idMap(relationNode.ID)
            Else
                If CurrentPlan.Data.ContentModel.Data.DataGroups(relationNode.GroupID).Contains(relationNode.ID) = False Then
                    NodesToRemove.Add(relationNode)
                End If
            End If

            If relationNode.Nodes IsNot Nothing Then
                UpdateRelationNodeIDs(CurrentPlan, relationNode.Nodes, idMap)
            End If

        Next

        For Each relationNode In NodesToRemove
            relationNode.Remove()
        Next

        relationNodes.Save()
    End Sub

    Public MapIDs As IDictionary(Of String, String)
End Class
