''' <summary>
''' Copies IsReady and Qualifiers from a reference ContentModel onto data items that match by group
''' ID and item ID, then copies Qualifiers onto matching qualifying settings. Each changed item is
''' saved. Anything the reference lacks is left unchanged.
''' </summary>
Public Class UpdateQualification
    Implements IDocumentAction

    Public ContentModel As Renvetro.Data.ContentModel

    Public Sub Run(DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        For Each group As Renvetro.Data.IDataItemCollection In DocumentInfo.Document.ContentModel.Data.DataGroups
            ' The loop casts each item to DataItemQualify, so every item in every document group
            ' must be one.
            For Each item As Renvetro.Data.DataItemQualify In group
                ' Both Contains checks run before any indexing, so a group or item the reference
                ' lacks is skipped rather than looked up.
                If Me.ContentModel.Data.DataGroups.Contains(group.ID) AndAlso Me.ContentModel.Data.DataGroups(group.ID).Contains(item.ID) Then
                    Dim referenceItem As Renvetro.Data.DataItemQualify = Me.ContentModel.Data.DataGroups.Item(group.ID)(item.ID)
                    item.IsReady = referenceItem.IsReady
                    item.Qualifiers = referenceItem.Qualifiers
                    ' Each item is saved as soon as it is updated, not in one batch at the end.
                    item.Save()
                    referenceItem = Nothing
                End If
            Next
        Next

        ' The settings pass runs after the data pass and does not depend on it.
        For Each Group As Renvetro.Data.ISettingItemCollection In DocumentInfo.Document.ContentModel.Data.SettingGroups
            For Each Item As Renvetro.Data.SettingItem In Group
                ' Only qualifying settings take qualifiers; other settings, and settings of a group
                ' the reference lacks, are skipped.
                If TypeOf Item Is Renvetro.Data.SettingItemQualify AndAlso Me.ContentModel.Data.SettingGroups.Contains(Group.ID) Then
                    Dim referenceGroup As Renvetro.Data.ISettingItemCollection = Me.ContentModel.Data.SettingGroups.Item(Group.ID)
                    If referenceGroup.Contains(Item.ID) Then
                        ' The reference setting is found by the same ID in the reference group of
                        ' the same ID.
                        Dim referenceSetting As Renvetro.Data.SettingItemQualify = referenceGroup.Item(Item.ID)
                        ' This cast cannot fail, because the TypeOf test above already checked
                        ' Item.
                        CType(Item, Renvetro.Data.SettingItemQualify).Qualifiers = referenceSetting.Qualifiers
                        Item.Save()
                        referenceSetting = Nothing
                    End If
                    referenceGroup = Nothing
                End If
            Next
        Next
    End Sub
End Class
