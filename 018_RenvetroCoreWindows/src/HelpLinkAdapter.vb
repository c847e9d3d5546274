''' <summary>
''' Shows a HelpResource as a link: its image and text, and a click runs its Action.
''' </summary>
Public Class HelpLinkAdapter
    Inherits LinkLabel

    Public ReadOnly HelpResource As HelpResource

    Public Sub New(ByVal HelpResource As HelpResource)
        Me.HelpResource = HelpResource
        AutoSize = True
        Text = HelpResource.Text
        If HelpResource.Image IsNot Nothing Then
            Image = HelpResource.Image
            ImageAlign = ContentAlignment.MiddleLeft
            TextAlign = ContentAlignment.MiddleLeft
            Padding = New Padding(HelpResource.Image.Width + 4, 0, 0, 0)
        End If
    End Sub

    Protected Overrides Sub OnLinkClicked(ByVal e As LinkLabelLinkClickedEventArgs)
        MyBase.OnLinkClicked(e)
        If HelpResource.Action IsNot Nothing Then
            HelpResource.Action.HandleEvent(Me, EventArgs.Empty)
        End If
    End Sub
End Class
