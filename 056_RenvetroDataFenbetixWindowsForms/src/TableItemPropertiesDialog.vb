' Modal OK/Cancel dialog that offers a TableItemProperties editor through the IPropertiesDialog
' interface. Setting Item stores the PlanItem and passes it to the editor. InternalCommands is not
' stored here but read from and written to the editor's field, so the commands reach the
' table-style button. Each button sets DialogResult before closing, and ShowDialog returns that
' value to the caller.
Partial Public Class TableItemPropertiesDialog
    Implements IPropertiesDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Dim _item As Renvetro.Data.PlanItem
    Property Item() As Renvetro.Data.PlanItem Implements IPropertiesDialog.Item
        Get
            Return _item
        End Get
        Set(ByVal Value As Renvetro.Data.PlanItem)
            _item = Value
            ' The editor's Item property is typed TableItem, so the PlanItem given here must be a
            ' TableItem or Nothing.
            TableItemProperties1.Item = _item
        End Set
    End Property

    ''' <summary>
    ''' This method is private, so callers reach the modal display only through
    ''' IPropertiesDialog.ShowDialog.
    ''' </summary>
    Private Function ShowItemDialog() As System.Windows.Forms.DialogResult Implements IPropertiesDialog.ShowDialog
        Return Me.ShowDialog()
    End Function

    Property InternalCommands() As Renvetro.Views.CommandCollection Implements IPropertiesDialog.InternalCommands
        Get
            Return TableItemProperties1.InternalCommands
        End Get
        Set(ByVal value As Renvetro.Views.CommandCollection)
            TableItemProperties1.InternalCommands = value
        End Set
    End Property

    Private Sub TableItemProperties1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TableItemProperties1.Load

    End Sub
End Class
