''' <summary>
''' The Review toolbar button: shows each of Reviews that is enabled, passed or failed, in one
''' window.
''' </summary>
Public Class Reviewer
    Implements Renvetro.Core.Review.IReviewer

    Public Property Reviews As New List(Of Review)

    Public Sub Go(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object) Implements Renvetro.Core.Review.IReviewer.Go
        Using Window As New Form
            Window.Text = "Review"
            Window.StartPosition = FormStartPosition.CenterParent
            Window.Size = New Size(520, 420)
            Dim Panel As New FlowLayoutPanel
            Panel.Dock = DockStyle.Fill
            Panel.FlowDirection = FlowDirection.TopDown
            Panel.WrapContents = False
            Panel.AutoScroll = True
            Window.Controls.Add(Panel)
            ' Reviews that are not enabled get no view and are skipped.
            For Each Item As Review In Reviews
                If Item.Enabled Then
                    Dim View As New ReviewView
                    ' Each view takes the panel's client width less 25 once, when it is added, so
                    ' the views are not resized with the window afterwards.
                    View.Width = Panel.ClientSize.Width - 25
                    View.Review = Item
                    Panel.Controls.Add(View)
                End If
            Next
            ' The count is zero only when Reviews is empty or none of its items is enabled.
            If Panel.Controls.Count = 0 Then
                Dim Label As New Label
                Label.AutoSize = True
                Label.Text = "There is nothing to review in this plan."
                Panel.Controls.Add(Label)
            End If
            ' A Parent that is not an IWin32Window becomes Nothing, so the dialog is shown without
            ' it as owner; Using disposes the window once it closes.
            Window.ShowDialog(TryCast(Parent, IWin32Window))
        End Using
    End Sub

End Class
