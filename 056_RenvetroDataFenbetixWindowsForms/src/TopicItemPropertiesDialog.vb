''' <summary>
''' Modal dialog for a topic plan item. Setting Item stores the PlanItem and passes it to the
''' embedded TopicProperties1 control, cast to TextItem. Any other item type throws
''' InvalidCastException, while Nothing passes through. InternalCommands keeps no state of its own
''' and reads and writes the control's collection. The OK and Cancel buttons set DialogResult before
''' closing. The privately implemented ShowDialog returns that result to callers working through the
''' interface.
''' </summary>
Public Class TopicItemPropertiesDialog
    Implements IPropertiesDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private _item As Renvetro.Data.PlanItem
    Public Property Item() As Renvetro.Data.PlanItem Implements IPropertiesDialog.Item
        Get
            Return _item
        End Get
        Set(ByVal value As Renvetro.Data.PlanItem)
            _item = value
            TopicProperties1.Item = CType(_item, TextItem)
        End Set
    End Property

    Private Function ShowDialog() As System.Windows.Forms.DialogResult Implements IPropertiesDialog.ShowDialog
        Return MyBase.ShowDialog()
    End Function
    Public Property InternalCommands() As Renvetro.Views.CommandCollection Implements IPropertiesDialog.InternalCommands
        Get
            Return Me.TopicProperties1.InternalCommands
        End Get
        Set(ByVal value As Renvetro.Views.CommandCollection)
            Me.TopicProperties1.InternalCommands = value
        End Set
    End Property
End Class
