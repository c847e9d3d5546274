' Presents ChartItemProperties as a modal dialog behind IPropertiesDialog, forwarding Item and
' InternalCommands straight to that control. After ShowDialog returns, reading Item goes through
' the control's getter, which copies the edited title and colour set onto the item. OK and Cancel
' only set DialogResult and close.
Imports Renvetro.Views

Public Class ChartItemPropertiesDialog
    Implements IPropertiesDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private _item As PlanItem

    Public Property Item() As PlanItem Implements IPropertiesDialog.Item
        Get
            ' The result is read from the control rather than from _item, so the edits are copied
            ' onto the item on the way out.
            Return ChartItemProperties1.Item
        End Get
        Set(ByVal value As PlanItem)
            _item = value
            ' The value must be a ChartItem or Nothing, because it is converted to ChartItem here.
            ChartItemProperties1.Item = _item
        End Set
    End Property

    ''' <summary>
    ''' This is private, so callers reach it only through IPropertiesDialog.
    ''' </summary>
    Private Overloads Function ShowDialog() As System.Windows.Forms.DialogResult Implements IPropertiesDialog.ShowDialog
        Return MyBase.ShowDialog()
    End Function

    Public Property InternalCommands() As CommandCollection Implements IPropertiesDialog.InternalCommands
        Get
            Return ChartItemProperties1.InternalCommands
        End Get
        Set(ByVal value As CommandCollection)
            ChartItemProperties1.InternalCommands = value
        End Set
    End Property

End Class
