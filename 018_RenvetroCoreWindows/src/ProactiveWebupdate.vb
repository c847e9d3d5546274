''' <summary>
''' Dialog form whose OK and Cancel buttons set the matching DialogResult and close it. On load, its
''' font becomes the system icon title font one size unit larger. GetFont first asks for a regular
''' style and, if the font family rejects that style with an ArgumentException, keeps the source
''' font's own style.
''' </summary>
Public Class ProactiveWebupdate

    Private Sub ProgressWebupdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Font = GetFont(SystemFonts.IconTitleFont, 1)
    End Sub

    Private Shared Function GetFont(ByVal Font As Font, ByVal SizeOffset As Integer, Optional ByVal Style As FontStyle = FontStyle.Regular) As Font
        Try
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As ArgumentException
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

End Class
