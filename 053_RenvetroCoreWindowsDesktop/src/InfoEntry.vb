Imports Renvetro.Events

''' <summary>
''' One entry of the Home page: an image, a title that runs the entry's action, and its text.
''' </summary>
Public Class InfoEntryItem
    Public Image As Image
    Public Title As String
    Public Text As String
    Public Action As IEventHandler(Of EventArgs)
End Class

''' <summary>
''' Shows one InfoEntryItem, read once in the constructor, so later changes to the item's fields do
''' not update the labels or the picture.
''' </summary>
Public Class InfoEntry
    Inherits UserControl

    Public ReadOnly Item As InfoEntryItem
    Private WithEvents TitleLink As New LinkLabel
    Private TextLabel As New Label
    Private Picture As New PictureBox

    Public Sub New(ByVal Item As InfoEntryItem)
        Me.Item = Item
        Me.AutoSize = True
        Picture.Image = Item.Image
        Picture.SizeMode = PictureBoxSizeMode.AutoSize
        Picture.Dock = DockStyle.Left
        TitleLink.Text = Item.Title
        TitleLink.AutoSize = True
        TitleLink.Dock = DockStyle.Top
        ' Setting the font explicitly keeps the title in bold, based on the font the control had
        ' when built, and stops it following later font changes.
        TitleLink.Font = New Font(Me.Font, FontStyle.Bold)
        TextLabel.Text = Item.Text
        TextLabel.AutoSize = True
        TextLabel.Dock = DockStyle.Top
        ' The last control added docks first, so Picture takes the left edge, TitleLink takes the
        ' top of what remains, and TextLabel sits below the title.
        Controls.Add(TextLabel)
        Controls.Add(TitleLink)
        Controls.Add(Picture)
    End Sub

    Private Sub TitleLink_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles TitleLink.LinkClicked
        ' Action may be Nothing, and then a click on the title does nothing.
        If Item.Action IsNot Nothing Then
            Item.Action.HandleEvent(Me, EventArgs.Empty)
        End If
    End Sub

End Class
