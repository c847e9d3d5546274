''' <summary>
''' Removes settings from the group named by GroupId, using this list's MatchSetting entries as
''' rules. Exact entries are applied first. They are then taken out of the list itself, so a later
''' Run no longer applies them. The remaining entries remove settings whose ID starts or ends with
''' their Text.
''' </summary>
Public Class RemoveSettings
    Inherits List(Of Renvetro.Document.RemoveSettings.MatchSetting)
    Implements Renvetro.Document.IDocumentAction

    Public GroupId As String

    Public Sub Run(ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs) Implements IDocumentAction.Run
        Dim removals As New List(Of Renvetro.Data.SettingItem)
        Dim group As Renvetro.Data.ISettingItemCollection = DocumentInfo.Document.ContentModel.Data.SettingGroups(Me.GroupId)

        ' Runs backwards so that Me.Remove does not shift entries that have not been visited yet.
        ' An exact entry with no matching setting stays in the list for the pattern pass.
        For i As Integer = Me.Count - 1 To 0 Step -1
            Dim setting As Renvetro.Document.RemoveSettings.MatchSetting = Me(i)
            If setting.Exact = True Then
                If group.Contains(setting.Text) Then
                    removals.Add(group.Item(setting.Text))
                    Me.Remove(setting)
                End If
            End If
        Next
        ' Deletes the exact matches and empties removals so the same list can collect the pattern
        ' matches.
        For i As Integer = removals.Count - 1 To 0 Step -1
            group.Remove(removals.Item(i).ID)
            removals.Remove(removals.Item(i))
        Next

        For Each [set] As Renvetro.Data.SettingItem In group
            For Each s As Renvetro.Document.RemoveSettings.MatchSetting In Me
                ' Within one entry, StartsWith is checked before EndsWith. For Text "Foo" with
                ' StartsWith set, "Foo" and "FooBar" are removed but "BarFoo" is not. A setting
                ' matched by two entries is added twice.
                If s.StartsWith AndAlso [set].ID.StartsWith(s.Text) Then
                    removals.Add([set])
                ElseIf s.EndsWith AndAlso [set].ID.EndsWith(s.Text) Then
                    removals.Add([set])
                End If
            Next
        Next
        For i As Integer = removals.Count - 1 To 0 Step -1
            group.Remove(removals.Item(i).ID)
            removals.Remove(removals.Item(i))
        Next
    End Sub

    <System.ComponentModel.DefaultProperty("Text")> _
    Public Class MatchSetting
        Public StartsWith As Boolean
        Public EndsWith As Boolean
        Public Exact As Boolean
        Public Text As String
    End Class
End Class
