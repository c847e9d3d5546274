''' <summary>
''' Keeps the chart settings object's 3D flag in step with the two radio buttons: the setter checks
''' ux3D or ux2D to match Use3D, and only changes to ux3D are written back. The setter first sets
''' _settings to Nothing so the CheckedChanged handler sees no settings while the controls are being
''' synced, and stores the new object afterwards. When the incoming value is Nothing, the buttons
''' keep their current state.
''' </summary>
Public Class ChartType
    Private _settings As ChartSettingsWrapper
    Public Property Settings() As ChartSettingsWrapper
        Get
            Return _settings
        End Get
        Set(ByVal aSetting As ChartSettingsWrapper)
            _settings = Nothing
            '
            If Not (aSetting Is Nothing) Then
                If aSetting.Use3D Then
                    ux3D.Checked = True
                Else
                    ux2D.Checked = True
                End If
            End If
            '
            _settings = aSetting
        End Set
    End Property

    Private Sub ux3D_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ux3D.CheckedChanged
        If Not (Settings Is Nothing) Then
            Settings.Use3D = ux3D.Checked
        End If
    End Sub
End Class
