Imports Renvetro.Data

Public Class DataItemModifier
    ''' <summary>
    ''' Throws InvalidCastException unless the item is a Data.PlanItem. On a clash the id is
    ''' replaced with a new GUID rather than a numbered suffix, so no further lookup is needed.
    ''' </summary>
    Public Sub AddAsNew(ByRef DataItem As Data.IDataItem, ByVal TargetDocument As Document.IDocument)
        Dim PlanItem As Data.PlanItem = CType(DataItem, Data.PlanItem)
        'For imports into documented sections, ensure that the id
        'is not already used because information is shared between
        'documents and sections, so the ID's must be different.
        If TargetDocument.ContentModel.Data.DataGroups(DataItem.DataGroup.ID).Contains(DataItem.ID) Then
            'duplicate items have incrementing suffixes after a period.
            'Just use a guid as unique id so that no further testing is required or allowed
            PlanItem.ID = System.Guid.NewGuid.ToString
        End If
        PlanItem.IsUserAdded = True
        PlanItem.Save()
        ' Hands the PlanItem back through the ByRef argument so the caller holds the saved,
        ' user-added item.
        DataItem = PlanItem
    End Sub

    ''' <summary>
    ''' Expects an item with the same id to already exist in the target group. The flag is only ever
    ''' raised here, never cleared.
    ''' </summary>
    Public Sub Overwrite(ByRef DataItem As Data.IDataItem, ByVal TargetDocument As Document.IDocument)
        'Keep the user-added flag in case the overwritten item was previously an added item
        If CType(TargetDocument.ContentModel.Data.DataGroups(DataItem.DataGroup.ID)(DataItem.ID), Data.PlanItem).IsUserAdded Then
            CType(DataItem, Data.PlanItem).IsUserAdded = True
        End If
    End Sub
End Class
