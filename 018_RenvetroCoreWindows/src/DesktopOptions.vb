' Edits desktop preferences: the constructor copies font, auto-backup flag and interval, MRU and
' Acrobat-warning flags from UserSettings into controls, and OK writes them back, saves and closes
' with an OK result. The interval must parse as an integer; zero or less turns auto-backup off but
' keeps the stored interval, and anything above Integer.MaxValue / 60000 (35791 passes, 35792 does
' not) is refused so the interval times 60000 fits Int32. On a parse error or refusal a message
' appears and nothing is written. Turning MRU off clears its list. On load the header grows four
' points over the icon-title font.
Partial Public Class DesktopOptions
    Private UserSettings As UserSettings

    Public Sub New(ByVal UserSettings As UserSettings)
        InitializeComponent()
        Me.UserSettings = UserSettings

        LabelFont.Font = UserSettings.DesktopFont
        LabelFont.Text = GetFontDescription(UserSettings.DesktopFont)
        CheckBoxAutoBackup.Checked = UserSettings.AutoBackup
        TextBoxAutoBackup.Enabled = CheckBoxAutoBackup.Checked
        TextBoxAutoBackup.Text = UserSettings.AutoBackupInterval.ToString
        CheckBoxUseMru.Checked = UserSettings.UseMru
        CheckBoxAcrobat.Checked = UserSettings.AcrobatWarning
    End Sub

    Private Sub ButtonFont_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles ButtonFont.Click
        FontDialog1.Font = LabelFont.Font
        If FontDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            LabelFont.Font = FontDialog1.Font
            LabelFont.Text = GetFontDescription( _
                FontDialog1.Font _
            )
        End If
    End Sub

    Private Shared Function GetFontDescription(ByVal Font As Font) As String
        Return Font.Name & ", " & Font.Style.ToString & _
            ", " & Font.Size.ToString
    End Function

    Private Sub ButtonOk_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles ButtonOk.Click
        Dim Interval As Integer

        Try
            Interval = Integer.Parse(TextBoxAutoBackup.Text)
        Catch ex As Exception
            MessageBox.Show( _
                "The number you've entered is not in a valid format.", _
                "Cannot update auto-backup interval", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation _
            )
            Exit Sub
        End Try

        If Interval <= 0 Then
            UserSettings.AutoBackup = False
        ElseIf Interval <= (Integer.MaxValue / 60000) Then
            UserSettings.AutoBackupInterval = Interval
            UserSettings.AutoBackup = CheckBoxAutoBackup.Checked
        Else
            MessageBox.Show( _
                "The number you've entered is too large.", _
                "Cannot update auto-backup interval", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation _
            )
            Exit Sub
        End If

        UserSettings.DesktopFont = LabelFont.Font
        UserSettings.UseMru = CheckBoxUseMru.Checked
        UserSettings.AcrobatWarning = CheckBoxAcrobat.Checked

        If UserSettings.UseMru = False Then
            UserSettings.Mru.Clear()
        End If

        UserSettings.Save()

        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub ButtonCancel_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    )
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub DesktopOptions_Load( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles MyBase.Load
        MyBase.Font = SystemFonts.IconTitleFont
        LabelHeader.Font = GetFont( _
            Me.Font, 4, FontStyle.Regular _
        )
    End Sub

    Private Shared Function GetFont( _
        ByVal Font As Font, _
        ByVal SizeOffset As Int32, _
        Optional ByVal Style As FontStyle = FontStyle.Regular _
    ) As Font
        Try
            Return New Font( _
                Font.FontFamily, _
                Font.Size + SizeOffset, _
                Style _
            )
        Catch ex As System.ArgumentException
            Return New Font( _
                Font.FontFamily, _
                Font.Size + SizeOffset, _
                Font.Style _
            )
        End Try
    End Function

    Private Sub CheckBoxAutoBackup_CheckedChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles CheckBoxAutoBackup.CheckedChanged
        TextBoxAutoBackup.Enabled = CheckBoxAutoBackup.Checked
    End Sub

    Private Sub CheckBoxAutoBackup_Resize( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles CheckBoxAutoBackup.Resize
        TextBoxAutoBackup.Left = CheckBoxAutoBackup.Right
        LabelMinutes.Left = TextBoxAutoBackup.Right
    End Sub

End Class
