' Edits a chart item through a clone that is shown in the nested plan-item editor, plus a combo
' box of colour sets. The title and the chosen colour set reach the real item only when the Item
' getter is read. So the caller sets Item, lets the user edit, then reads Item back. The options
' button runs the "chartOptions" command, which the caller must first supply in InternalCommands.
Imports Renvetro.Views

Public Class ChartItemProperties

    Public Sub New()
        InitializeComponent()
    End Sub

    Private _item As ChartItem

    Public Property Item() As ChartItem
        Get
            ' The title box is bound to the clone, so typed titles stay on the clone until this
            ' getter copies them across.
            If _item IsNot Nothing AndAlso PlanItemProperties1.Item IsNot Nothing AndAlso _item.Title <> PlanItemProperties1.Item.Title Then
                _item.Title = PlanItemProperties1.Item.Title
            End If
            ' The selected colour set is likewise copied onto the real item only here.
            If _item IsNot Nothing AndAlso uxChartColors.SelectedValue IsNot Nothing Then
                _item.ChartColorSet = CType(uxChartColors.SelectedValue, ChartItem.ChartColorSets)
            End If
            Return _item
        End Get
        Set(ByVal value As ChartItem)
            ' Rebinding the combo box raises SelectedIndexChanged, which leaves the item alone:
            ' the colour set reaches the item only through the Item getter.
            _item = Nothing
            If value IsNot Nothing Then
                ' Giving the editor a clone keeps the real item's title unchanged until Item is
                ' read.
                PlanItemProperties1.Item = value.Clone
                uxChartColors.DisplayMember = "DisplayText"
                uxChartColors.ValueMember = "Value"
                ' The list is rebuilt on every assignment from the ChartColorSets enum, with
                ' display text taken from resources.
                uxChartColors.DataSource = ConvertEnumForBinding.CreateList(New ChartItem.ChartColorSets, My.Resources.ChartColorSets.ResourceManager)
                uxChartColors.SelectedValue = value.ChartColorSet
            End If
            ' _item is assigned only after binding, so a read of Item during binding finds Nothing
            ' and copies nothing.
            _item = value
        End Set
    End Property

    Public InternalCommands As Renvetro.Views.CommandCollection

    Private Sub uxChartColors_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxChartColors.SelectedIndexChanged
        ' The options button is enabled only while the first colour set in the list is selected.
        uxChartOptions.Enabled = uxChartColors.SelectedIndex = 0
    End Sub

    Private Sub uxChartOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxChartOptions.Click
        ' The "colors" argument is passed only if a "chartOptions" command has been registered.
        If InternalCommands.Contains("chartOptions") Then
            Dim cmd = InternalCommands("chartOptions")
            cmd.Execute("colors")
        End If
    End Sub

End Class
