' Merges the data items held in this collection into the open document and asks the user before
' overwriting an existing item. Run attaches BeforeMergeItem to the data's event for one Merge
' call and detaches it in Finally, even if Merge throws. The handler uses the per-instance
' yes-to-all and no-to-all flags. It also gives accepted replacements the existing item's
' qualifiers and records the first accepted item as group/id, which Run then queues as a
' select-item instruction.
Imports Renvetro.Data, Renvetro.Fact

Public Class MergeDataItems
    Inherits System.Collections.ObjectModel.Collection(Of IDataItem)
    Implements IDocumentAction

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        ' Reset so the selection reflects only this run. _yesall and _noall are not reset here, so
        ' answers given in one run carry into later runs of the same instance.
        ItemId = Nothing
        TargetDocument = DocumentInfo.Document
        With DocumentInfo.Document.ContentModel.Data
            AddHandler .BeforeMergeItem, AddressOf BeforeMergeItem
            Try
                .Merge(Me)
            Finally
                RemoveHandler .BeforeMergeItem, AddressOf BeforeMergeItem
            End Try
        End With

        If String.IsNullOrEmpty(ItemId) = False Then
            DocumentInfo.DelayedInstructions.Add(New Renvetro.Document.SelectItemInstruction(ItemId))
        End If
    End Sub

    Private Sub BeforeMergeItem(ByVal sender As Object, ByVal e As MergeItemEventArgs)
        Dim dataItem As DataItemQualify = e.DataItem
        Dim existingItem As DataItemQualify = Nothing

        If dataItem.DataGroup Is Nothing = False Then
            existingItem = TargetDocument.ContentModel.Data.DataGroups(dataItem.DataGroup.ID)(dataItem.ID)
        End If

        If _yesall = False AndAlso existingItem Is Nothing = False Then
            If _noall = False Then
                Dim YesAllNoForm As New YesNoAll
                Dim sourceItem = CType(dataItem, Renvetro.Data.PlanItem)
                Dim destItem = CType(existingItem, Renvetro.Data.PlanItem)

                Dim DocumentType As Renvetro.Document.DataType = TargetDocument.DataItemInfo.DataTypes(destItem.DataGroup.ID)

                Dim userResponse = YesAllNoForm.ShowDialog("Would you like to overwrite the existing " & DocumentType.Name.ToLower() & " """ & destItem.Title & """ modified: " & destItem.LastModifiedDateTime.ToString() & " with the source " & DocumentType.Name.ToLower() & " """ & sourceItem.Title & """ modified:" & sourceItem.LastModifiedDateTime.ToString() & "?", "Overwrite existing items", DocumentType.LargeImage)

                If userResponse = YesNoAll.Results.No Then
                    e.Cancel = True
                ElseIf userResponse = YesNoAll.Results.NoToAll Then
                    _noall = True
                    e.Cancel = True
                ElseIf userResponse = YesNoAll.Results.YesToAll Then
                    _yesall = True
                End If
            Else
                e.Cancel = True
            End If
        End If

        ' An accepted overwrite replaces the content but keeps the target item's qualifiers.
        If e.Cancel = False AndAlso (existingItem Is Nothing) = False Then
            dataItem.Qualifiers = existingItem.Qualifiers
        End If

        If e.Cancel = False AndAlso String.IsNullOrEmpty(ItemId) = True Then
            ' For example, group Tasks and item T1 give "Tasks/T1". Later accepted items do not
            ' replace it.
            ItemId = e.DataGroup.ID & "/" & dataItem.ID
        End If
    End Sub

    Private ItemId As String
    Private TargetDocument As IDocument
    Private _noall As Boolean
    Private _yesall As Boolean
End Class
