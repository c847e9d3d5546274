''' <summary>
''' Lets the user edit a TableItem's publish style with a combo box built from the
''' TableItem.PublishTableStyle values and the TableStyles resources, and hands the item to an
''' embedded PlanItemProperties editor for its shared fields. Selecting the first style enables a
''' button that runs the "sections" command with "tables".
''' </summary>
Public Class TableItemProperties
    Dim _item As TableItem
    Property Item() As TableItem
        Get
            Return _item
        End Get
        Set(ByVal Value As TableItem)
            ' Clearing _item first means SelectedIndexChanged, which can fire while the data
            ' source and selected value are assigned below, finds Item empty and does not write a
            ' style back into the item.
            _item = Nothing
            If Not Value Is Nothing Then
                PlanItemProperties1.Item = Value
                uxTableStyles.DisplayMember = "DisplayText"
                uxTableStyles.ValueMember = "Value"
                uxTableStyles.DataSource = ConvertEnumForBinding.CreateList(CType(0, TableItem.PublishTableStyle), My.Resources.TableStyles.ResourceManager)
                uxTableStyles.SelectedValue = Value.PublishStyle
            End If
            _item = Value
        End Set
    End Property

    Private Sub uxTableStyles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxTableStyles.SelectedIndexChanged
        If Not Item Is Nothing Then
            Item.PublishStyle = CInt(uxTableStyles.SelectedValue)
        End If
        uxTableStyleButton.Enabled = (uxTableStyles.SelectedIndex = 0)
    End Sub

    Public InternalCommands As Renvetro.Views.CommandCollection
    Private Sub uxTableStyleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxTableStyleButton.Click
        ' If the collection has no "sections" command, the click does nothing.
        If InternalCommands.Contains("sections") Then
            InternalCommands.Item("sections").Execute("tables")
        End If
    End Sub
End Class
