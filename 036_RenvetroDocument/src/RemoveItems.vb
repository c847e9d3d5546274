''' <summary>
''' Removes every data item whose ID starts with any prefix in the comma-separated StartsWith.
''' Matches are collected first and removed afterwards, so groups are not changed during
''' enumeration. An item that matches two prefixes is listed twice.
''' </summary>
Public Class RemoveItems
    Implements IDocumentAction

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        Dim deleteList As New List(Of Renvetro.Data.IDataItem)
        Dim item As Renvetro.Data.IDataItem

        For Each group In DocumentInfo.Document.ContentModel.Data.DataGroups
            For Each dataItem As Renvetro.Data.IDataItem In group
                For Each idStarts In StartsWith.Split(",")
                    If dataItem.ID.StartsWith(idStarts) = True Then
                        deleteList.Add(dataItem)
                    End If
                Next
            Next
        Next

        For Each item In deleteList
            CType(item, Renvetro.Fact.IEditableFact).Remove()
        Next
    End Sub

    Public StartsWith As String
End Class
