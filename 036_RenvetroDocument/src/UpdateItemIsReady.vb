''' <summary>
''' For every data item in the all-groups view, copies a stored "IsReady_&lt;id&gt;" setting from
''' PlanSettings into the item's WasReady flag and saves the item. Items without such a setting are
''' left unchanged.
''' </summary>
Public Class UpdateItemIsReady
    Implements Renvetro.Document.IDocumentAction

    Public Sub Run(ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs) Implements IDocumentAction.Run
        Dim setting As Renvetro.Data.ISettingItemCollection = DocumentInfo.Document.ContentModel.Data.SettingGroups.Item("PlanSettings")
        ' The loop variable is typed DataItemQualify, so every item in ALLGROUPS must be one, or
        ' the cast fails.
        For Each item As Renvetro.Data.DataItemQualify In DocumentInfo.Document.ContentModel.Data.DataGroups(Renvetro.Data.DataGroupsUnion.ALLGROUPS)
            If setting.Contains("IsReady_" & item.ID) Then
                Dim si As Renvetro.Data.SettingItem = setting.Item("IsReady_" & item.ID)
                If si Is Nothing = False Then
                    ' The setting must be a NameValueItem holding a Boolean; DirectCast will not
                    ' convert other values.
                    item.WasReady = DirectCast(CType(si, Renvetro.Data.NameValueItem).Value, Boolean)
                    ' Plan items are saved through PlanItem.Save(False); all other items go
                    ' through DataItem.Save.
                    If TypeOf item Is Renvetro.Data.PlanItem Then
                        CType(item, Renvetro.Data.PlanItem).Save(False)
                    Else
                        CType(item, Renvetro.Data.DataItem).Save()
                    End If
                End If
            End If
        Next
    End Sub
End Class
