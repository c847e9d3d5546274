' Shows an update-check dialog. The host sets SerialNumber, ProductId, Version and the two
' check-box flags. The Check button asks UpdateHelper for a result and stores it through
' UpdateInfo, whose setter refreshes the server-version, size and time labels and the Download
' button. Download passes the stored result to UpdateHelper.LaunchDownload and closes with OK,
' while Close returns Cancel.
Imports System

Public Class UpdateWindow

  Public Event SendCdiLogs(ByVal sender As Object, ByVal e As System.EventArgs)


  Public SerialNumber As String
  Public ProductId As String
  Public LastUse As Date

  ''' <summary>
  ''' Rates used by GetSpeed as divisors of the value computed from Size.
  ''' </summary>
  Const BroadbandKbps As Double = 600
  Const ModemKbps As Double = 56.6

  Public Property UpdateEnabled() As Boolean
    Get
      Return CheckBoxUpdate.Checked
    End Get
    Set(ByVal value As Boolean)
      CheckBoxUpdate.Checked = value
    End Set
  End Property

  Public Property CdiEnabled() As Boolean
    Get
      Return CheckBoxCdi.Checked
    End Get
    Set(ByVal value As Boolean)
      CheckBoxCdi.Checked = value
    End Set
  End Property

  ''' <summary>
  ''' Backing field, which the button handlers read directly.
  ''' </summary>
  Private _UpdateInfo As Server_Updates.UpdateResult
  Public Property UpdateInfo() As Server_Updates.UpdateResult
    Get
      Return _UpdateInfo
    End Get
    Set(ByVal value As Server_Updates.UpdateResult)
      _UpdateInfo = value
      If _UpdateInfo IsNot Nothing Then
        If _UpdateInfo.Available = True Then
          LabelServerVersion.Text = _UpdateInfo.Version
          ' For example, a Size of 2,621,440 gives 2.5, shown as "2.5 MB".
          LabelSize.Text = (_UpdateInfo.Size / 1024 / 1024).ToString(".#") & " MB"

          ' With that size this gives 20480. Divided by 600, that is about 34 seconds; divided by
          ' 56.6, about 362 seconds, shown as "6 minutes".
          Dim megabits As Double = (_UpdateInfo.Size * 8) / 1024

          LabelBroadbandTime.Text = GetSpeed(megabits, BroadbandKbps) & " (broadband)"
          LabelModemTime.Text = GetSpeed(megabits, ModemKbps) & " (modem)"

          ' Download is enabled only for an available result, so ButtonDownload_Click always
          ' receives one.
          ButtonDownload.Enabled = True
        Else
          LabelServerVersion.Text = _UpdateInfo.Version
          LabelSize.Text = "NA"
          LabelBroadbandTime.Text = "NA"
          LabelModemTime.Text = "NA"
          ButtonDownload.Enabled = False
        End If
      Else
        LabelServerVersion.Text = "NA"
        LabelSize.Text = "NA"
        LabelBroadbandTime.Text = "NA"
        LabelModemTime.Text = "NA"
        ButtonDownload.Enabled = False
      End If
    End Set
  End Property

  Private _version As String
  Public Property Version() As String
    Get
      Return _version
    End Get
    Set(ByVal value As String)
      _version = value
      LabelVersion.Text = _version
    End Set
  End Property

  Private Sub ButtonCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCheck.Click
    If CdiEnabled Then
      RaiseEvent SendCdiLogs(Me, EventArgs.Empty)
    End If

    ' Assigning through the property, not the field, is what refreshes the labels.
    UpdateInfo = UpdateHelper.GetUpdateInfo(False, SerialNumber, ProductId, _version)
    ' A Nothing result shows no message box; the setter has already set the labels to "NA".
    If _UpdateInfo IsNot Nothing AndAlso _UpdateInfo.Available = False Then
      If String.IsNullOrEmpty(_UpdateInfo.Message) Then
        MessageBox.Show("No updates are available at this time.", "Update", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Else
        MessageBox.Show(_UpdateInfo.Message, "Update", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If
    End If
  End Sub

  Private Function GetSpeed(ByVal Size As Double, ByVal RatePerSecond As Double) As String
    Dim Value As Double = Size / RatePerSecond
    ' Values under 120 are shown in seconds and values under 7200 in minutes; larger values are
    ' shown in hours, all rounded to whole numbers.
    If Value < 120 Then
      Return Value.ToString(".") & " seconds"
    ElseIf Value < 7200 Then
      Return (Value / 60).ToString(".") & " minutes"
    Else
      Return (Value / 60 / 60).ToString(".") & " hours"
    End If
  End Function

  Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub ButtonDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDownload.Click
    ' Hands over the last result stored by a check.
    UpdateHelper.LaunchDownload(_UpdateInfo)
    Me.DialogResult = Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

  Private Sub UpdateWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.Font = System.Drawing.SystemFonts.IconTitleFont
  End Sub
End Class
