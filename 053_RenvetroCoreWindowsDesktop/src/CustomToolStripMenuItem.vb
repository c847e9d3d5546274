' Presents a CustomMenubarItem as a ToolStripMenuItem, copying its key, text and image once at
' construction and forwarding clicks to its Action.
Imports Renvetro.Core
Imports System.Windows.Forms

Public Class CustomToolStripMenuItem
    Inherits ToolStripMenuItem

    Public CustomMenubarItem As CustomMenubarItem

    Public Sub New(CustomMenubarItem As CustomMenubarItem)

        Me.CustomMenubarItem = CustomMenubarItem
        Me.Name = CustomMenubarItem.Key
        Me.Text = CustomMenubarItem.Text
        Me.Image = CustomMenubarItem.Image

    End Sub

    Private Sub Me_Click(sender As System.Object, e As System.EventArgs) Handles Me.Click
        ' An item with no Action ignores the click instead of failing.
        If Me.CustomMenubarItem.Action IsNot Nothing Then
            Me.CustomMenubarItem.Action.HandleEvent(sender, e)
        End If
    End Sub

End Class
