' Presents one clickable wizard task built from a link label, an optional check box, a selection
' marker picture and an indent spacer, and sizes itself from those parts. Clicking the link raises
' Clicked. Setting Selected raises ItemSelected, which can cancel the visual change; otherwise it
' shows the marker and switches the link between bold and regular.
Imports System.ComponentModel

Public Class WizardTask

	Public Event Clicked(ByVal Sender As Object, ByVal EventArgs As EventArgs)
	Public Event ItemSelected(ByVal sender As Object, ByVal EventArgs As CancelEventArgs)
	Public IndentSize As Integer = 16

#Region "LinkLabel"
	Private Sub LinkLabel_LinkClicked(ByVal sender As System.Object, _
	 ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel.LinkClicked
		RaiseEvent Clicked(Me, EventArgs.Empty)
	End Sub

	Public Property Image As Image
		Get
			Return LinkLabel.Image
		End Get
		Set(ByVal value As Image)
			LinkLabel.Image = value
			' Leaves room for the image plus 4 pixels, so a 16-pixel-wide image gives 20.
			Dim LinkPadding As Padding = LinkLabel.Padding
			If value Is Nothing Then
				LinkPadding.Left = 4
			Else
				LinkPadding.Left = Me.Image.Width + 4
			End If
			LinkLabel.Padding = LinkPadding
		End Set
	End Property
#End Region

#Region "Checkbox"
	Dim _ShowCheckBox As Boolean = False
	Public Overridable Property ShowCheckBox() As Boolean
		Get
			Return _ShowCheckBox
		End Get
		Set(ByVal value As Boolean)
			_ShowCheckBox = value
			CheckBox.Visible = value
		End Set
	End Property
#End Region

#Region "Text"
	Public Overrides Function GetPreferredSize(ByVal proposedSize As System.Drawing.Size) As System.Drawing.Size
		' Measures with bold so the width still fits once selection bolds the text.
		Dim BoldFont As Font = GetFont(LinkLabel.Font, FontStyle.Bold)
		proposedSize = TextRenderer.MeasureText(Me.Text, BoldFont)
		' GetFont may hand back the label's own font, which must not be disposed.
		If BoldFont IsNot LinkLabel.Font Then BoldFont.Dispose()
		Dim Width As Integer = PictureBoxSelected.Width + PictureBoxSelected.Padding.Horizontal + LinkLabel.Left + LinkLabel.Padding.Horizontal + proposedSize.Width + Space.Width + Space.Padding.Horizontal
		Dim Height As Integer = LinkLabel.Padding.Vertical + proposedSize.Height
		Height = Math.Max(Height, PictureBoxSelected.Height)
		Return New Size(Width, Height)
	End Function

	Public Overrides Property Text() As String
		Get
			Return LinkLabel.Text
		End Get
		Set(ByVal value As String)
			LinkLabel.Text = value
		End Set
	End Property


#End Region

#Region "Selected"
	Dim _Selected As Boolean
	Private _OwnedFont As Font
	Public Overridable Property Selected() As Boolean
		Get
			Return _Selected
		End Get
		Set(ByVal value As Boolean)
			' Stored before the event, so after a cancel Selected reports the new value while the
			' marker and font stay unchanged.
			_Selected = value
			Dim SelectArgs As New System.ComponentModel.CancelEventArgs(False)
			If value Then
				RaiseEvent ItemSelected(Me, SelectArgs)
			End If
			If SelectArgs.Cancel = False Then
				PictureBoxSelected.Visible = value
				If (value = True And Not LinkLabel.Font.Bold) OrElse (value = False And LinkLabel.Font.Bold) Then
					Dim NewFont As Font = GetFont(LinkLabel.Font, CType(IIf(value, FontStyle.Bold, FontStyle.Regular), FontStyle))
					If NewFont IsNot LinkLabel.Font Then
						LinkLabel.Font = NewFont
						' Fonts created here are owned by the control, and the previous one is
						' disposed once it is replaced.
						If _OwnedFont IsNot Nothing Then _OwnedFont.Dispose()
						_OwnedFont = NewFont
					End If
				End If
			End If
		End Set
	End Property
#End Region

#Region "Check Property"

	Private Shared Function GetFont(ByVal Font As Font, ByVal Style As FontStyle) As Font
		Dim Result As Font
		Try
			Result = New Font(Font, Style)
		Catch ex As ArgumentException
			Result = Font
		End Try
		Return Result
	End Function
	Public Property Checked() As Boolean
		Get
			Return CheckBox.Checked
		End Get
		Set(ByVal Value As Boolean)
			CheckBox.Checked = Value
		End Set
	End Property
#End Region

#Region "Indent"
	Dim _Indent As Integer
	Public Property Indent() As Integer
		Get
			Return _Indent
		End Get
		Set(ByVal Value As Integer)
			_Indent = Value
			Space.Visible = _Indent > 0
			' Indent 2 with the default IndentSize of 16 gives a 32-pixel spacer, and an Indent of
			' zero or less hides it.
			Space.Width = _Indent * IndentSize
		End Set
	End Property
#End Region
End Class
