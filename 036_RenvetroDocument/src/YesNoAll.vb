''' <summary>
''' Modal dialog that asks a question with Yes, Yes to All, No and No to All choices and returns the
''' matching Results value. ShowDialog sets the title, message and image, then blocks on the base
''' ShowDialog until the form closes. Each button handler stores its choice in _Value before
''' closing. If the window closes on its first showing without any button press, the caller gets
''' NoToAll.
''' </summary>
Public Class YesNoAll
	Public Enum Results
		Yes
		YesToAll
		No
		NoToAll
	End Enum

	Private _Value As Results = Results.NoToAll

	Public Function ShowDialog(ByVal Text As String, ByVal Title As String, ByVal Image As System.Drawing.Image) As Results
		Me.Text = Title
		Label1.Text = Text
		PictureBox1.Image = Image
		MyBase.ShowDialog(Owner)
		Return _Value
	End Function

	Private Sub YesB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles YesB.Click

		_Value = Results.Yes
		Me.Close()
	End Sub

	Private Sub YesAllB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles YesAllB.Click
		_Value = Results.YesToAll
		Me.Close()
	End Sub

	Private Sub NoB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoB.Click
		_Value = Results.No
		Me.Close()
	End Sub

	Private Sub NoAllB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoAllB.Click
		_Value = Results.NoToAll
		Me.Close()
	End Sub
End Class
