' Presents a CustomToolbarItem as a ToolStripButton. The constructor copies the item's key, text
' and image, clicks go to the item's Action, and Enabled changes raised by the item are copied
' onto the button.
Imports Renvetro.Core
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class CustomToolStripButtonItem
    Inherits ToolStripButton

    ''' <summary>
    ''' WithEvents hooks up the PropertyChanged handler below, and assigning another item here moves
    ''' that hook to it.
    ''' </summary>
    Public WithEvents CustomToolbarItem As CustomToolbarItem

    Public Sub New(CustomToolbarItem As CustomToolbarItem)

        Me.CustomToolbarItem = CustomToolbarItem
        Me.Name = CustomToolbarItem.Key
        Me.TextImageRelation = TextImageRelation.ImageAboveText
        Me.Text = CustomToolbarItem.Text
        Me.Image = CustomToolbarItem.Image

    End Sub

    Private Sub Me_Click(sender As System.Object, e As System.EventArgs) Handles Me.Click
        Me.CustomToolbarItem.Action.HandleEvent(sender, e)
    End Sub

    Private Sub CustomToolbarItem_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles CustomToolbarItem.PropertyChanged

        ' Only Enabled is mirrored, so later text or image changes on the item don't show.
        Select Case e.PropertyName
            Case "Enabled"
                Me.Enabled = Me.CustomToolbarItem.Enabled
        End Select

    End Sub

End Class
