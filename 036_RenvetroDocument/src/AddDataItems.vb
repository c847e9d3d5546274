' Copies the items listed in DataItemIds from group GroupID of NewContentModel into the open
' document. They are gathered into a fresh collection tagged with GroupID and passed to the
' document data's Merge in one call.
Imports Renvetro.Data

Public Class AddDataItems
    Implements IDocumentAction

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        Dim settingGroup = New Renvetro.Data.DataItemCollection(Of Renvetro.Data.DataItem)()
        Dim settingItem As Renvetro.Data.DataItem

        For Each Id In Me.DataItemIds
            settingItem = NewContentModel.Data.DataGroups(GroupID)(Id)
            settingGroup.Add(settingItem)
        Next
        settingGroup.ID = GroupID

        DocumentInfo.Document.ContentModel.Data.Merge(settingGroup)
    End Sub

    Public NewContentModel As Renvetro.Data.ContentModel
    Public DataItemIds() As String
    Public GroupID As String
End Class
