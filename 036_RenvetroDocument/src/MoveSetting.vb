' Moves one setting between setting groups, with Source and Target written as "groupId/settingId".
' The value is removed from the source and added to the target under targetId. Nothing changes
' when either group or the source setting is missing.
Imports Renvetro.Data

Public Class MoveSetting
    Implements IDocumentAction

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        Dim sourceGroup As Renvetro.Data.ISettingItemCollection
        Dim sourceGroupId, sourceId, targetGroupId, targetId As String
        Dim targetGroup As Renvetro.Data.ISettingItemCollection
        Dim settingItem As Renvetro.Data.SettingItem

        ' Text after a second slash is ignored, so "A/B/C" gives group A and id B. A path without
        ' a slash has no index 1 and throws.
        sourceGroupId = Source.Split("/"c)(0)
        sourceId = Source.Split("/"c)(1)
        targetGroupId = Target.Split("/"c)(0)
        targetId = Target.Split("/"c)(1)

        sourceGroup = DocumentInfo.Document.ContentModel.Data.SettingGroups(sourceGroupId)
        If sourceGroup IsNot Nothing Then
            targetGroup = DocumentInfo.Document.ContentModel.Data.SettingGroups(targetGroupId)
            If targetGroup IsNot Nothing AndAlso sourceGroup.Contains(sourceId) = True Then
                settingItem = sourceGroup(sourceId)
                If settingItem IsNot Nothing Then
                    sourceGroup.Remove(sourceId)
                    targetGroup.Add(targetId, settingItem.Value)
                End If
            End If
        End If
    End Sub

    Public Source As String
    Public Target As String
End Class
