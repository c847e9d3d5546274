''' <summary>
''' Sets the title of the plan item found by ItemKey to Title and clears its custom-title flag. A
''' custom title is kept when IgnoreCustomTitles is set. If the custom title's qualifiers evaluate
''' true, the user is asked first. Items that are missing or not plan items are ignored.
''' </summary>
<System.ComponentModel.DefaultProperty("Title")> _
Public Class UpdateTitle
    Implements Renvetro.Document.IDocumentAction

    Public ItemKey As String
    Public Title As String
    Public IgnoreCustomTitles As Boolean

    Public Sub Run(ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs) Implements IDocumentAction.Run
        Dim item As Renvetro.Data.IDataItem = DocumentInfo.Document.ContentModel.Data.DataGroups.GetDataItem(Me.ItemKey, True)
        If item Is Nothing = False AndAlso TypeOf item Is Renvetro.Data.PlanItem Then
            Dim planItem As Renvetro.Data.PlanItem = CType(item, Renvetro.Data.PlanItem)
            ' Example: with IgnoreCustomTitles True and IsCustomTitle True, the item is skipped.
            ' With IgnoreCustomTitles False, custom titles go on to the checks below.
            If Me.IgnoreCustomTitles = False OrElse planItem.IsCustomTitle = False Then
                ' An identical title causes no save and no prompt.
                If Me.Title <> planItem.Title Then
                    Dim updateTitle As Boolean = True
                    ' AndAlso means the qualifiers are evaluated only for custom titles. A custom
                    ' title whose qualifiers evaluate false is replaced without asking.
                    If planItem.IsCustomTitle AndAlso planItem.Qualifiers.Evaluate(DocumentInfo.Document.ContentModel.ExpertModel.ActionServicehandler) Then
                        ' Cancel leaves updateTitle False, so the custom title and its flag stay
                        ' as they are.
                        updateTitle = (MessageBox.Show(String.Format("We need to update your outline titles to support the Plan Setup change you just made. Would you like to replace your custom title ""{0}"" with the default title ""{1}""?", planItem.Title, Me.Title), "Replace Title?", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK)
                    End If
                    If updateTitle Then
                        planItem.Title = Me.Title
                        planItem.IsCustomTitle = False
                        planItem.Save(False)
                    End If
                End If
            End If
            planItem = Nothing
        End If
    End Sub
End Class
