' Lets the user choose a chart color set from a list built from the enum and its resource texts,
' writes the choice back to the assigned settings, and shows a matching preview image and caption.
Imports Renvetro.Data

Public Class ChartColors

    Private _settings As ChartSettingsWrapper
    Public Property Settings() As ChartSettingsWrapper
        Get
            Return _settings
        End Get
        Set(ByVal value As ChartSettingsWrapper)
            ' Cleared first so that the SelectedIndexChanged events raised while binding and
            ' selecting below find no settings and write nothing back.
            _settings = Nothing
            If value IsNot Nothing Then
                uxChartColors.DisplayMember = "DisplayText"
                uxChartColors.ValueMember = "Value"
                uxChartColors.DataSource = Renvetro.Data.ConvertEnumForBinding.CreateList(New OptionsChartColorSets, My.Resources.ChartColorSets.ResourceManager)
                uxChartColors.SelectedValue = value.ChartColors

                ' The preview image resource is looked up by "Color" plus the selected value's
                ' text.
                PictureBox1.BackgroundImage = DirectCast(My.Resources.Options.ResourceManager.GetObject("Color" & uxChartColors.SelectedValue.ToString), System.Drawing.Image)
                Label2.Text = uxChartColors.Text
            End If
            _settings = value
        End Set
    End Property

    Private Sub uxChartColors_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxChartColors.SelectedIndexChanged
        If Settings IsNot Nothing Then
            ' Runs only after the setter has stored the settings, copying each later user
            ' selection into them.
            Settings.ChartColors = uxChartColors.SelectedValue
            PictureBox1.BackgroundImage = DirectCast(My.Resources.Options.ResourceManager.GetObject("Color" & uxChartColors.SelectedValue.ToString), System.Drawing.Image)
            Label2.Text = uxChartColors.Text
        End If
    End Sub
End Class
