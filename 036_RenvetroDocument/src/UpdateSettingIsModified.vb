''' <summary>
''' For each setting in PlanSettings, reads a companion "&lt;id&gt;_IsModified" Boolean setting and
''' copies it into that setting's IsModified flag, then saves it.
''' </summary>
Public Class UpdateSettingIsModified
    Implements Renvetro.Document.IDocumentAction

    Public Sub Run(ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs) Implements IDocumentAction.Run
        Dim setting As Renvetro.Data.ISettingItemCollection = DocumentInfo.Document.ContentModel.Data.SettingGroups.Item("PlanSettings")
        ' Every setting in PlanSettings, the companion settings included, must be a
        ' SettingItemQualify, because the loop casts each one.
        For Each item As Renvetro.Data.SettingItemQualify In setting
            If setting.Contains(item.ID & "_IsModified") Then
                Dim si As Renvetro.Data.SettingItem = setting.Item(item.ID & "_IsModified")
                If si Is Nothing = False Then
                    item.IsModified = DirectCast(CType(si, Renvetro.Data.NameValueItem).Value, Boolean)
                    item.Save()
                End If
            End If
        Next
    End Sub
End Class
