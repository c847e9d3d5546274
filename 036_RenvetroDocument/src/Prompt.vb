''' <summary>
''' Shows Title and Text as a message. On a document load the message is queued as a delayed
''' instruction, and only for matching load contexts. Context, when set, is a comma list of contexts
''' that allow the message. NotContext is a comma list that suppresses it, and it is checked second,
''' so it wins. Entries are trimmed, so a Context of "Open, Import" matches "Import". Outside loads,
''' a message box appears at once.
''' </summary>
<System.ComponentModel.DefaultProperty("Text")> Public Class Prompt
    Implements IDocumentAction

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        If TypeOf (DocumentInfo) Is DocumentLoadEventArgs Then
            With CType(DocumentInfo, DocumentLoadEventArgs)
                Dim ShowForm As Boolean = True
                If Context Is Nothing = False Then
                    ShowForm = False
                    For Each ctx In DirectCast(Context, String).Split(",")
                        If .Context.Equals(ctx.Trim()) = True Then
                            ShowForm = True
                            Exit For
                        End If
                    Next
                End If

                If NotContext Is Nothing = False Then
                    For Each ctx In DirectCast(NotContext, String).Split(",")
                        If .Context.Equals(ctx.Trim()) = True Then
                            ShowForm = False
                            Exit For
                        End If
                    Next
                End If
                If ShowForm = True Then
                    .DelayedInstructions.Add(New FinishLoad_PromptUser(Me.Title, Me.Text))
                End If
            End With
        Else
            MessageBox.Show(Me.Text, Me.Title)
        End If
    End Sub

    Public Title As String
    Public Text As String
    Public Context As Object
    Public NotContext As Object
End Class
