' A dialog for choosing between inserting a new item under a typed title or picking one of a keyed
' list of existing items. The caller fills it through CanSelectNew, CanSelectExisting,
' ExistingItems, Title and Image before showing it. After an OK result, the caller reads
' InsertType and then either Title or GetSelectedKey. The two radio buttons decide which input is
' active through their CheckedChanged handlers. Disabling one option moves the choice to the
' other, or disables OK when neither option remains.
Imports System.Resources
Imports Renvetro.GUI

Public Class FormInsert

	Public Enum InsertTypeEnum
		[New]
		Existing
	End Enum

	''' <summary>
	''' List entry that shows Text but carries the dictionary Key, so GetSelectedKey can hand back
	''' the key of the chosen entry.
	''' </summary>
	Private Class KeyedListboxItem
		Public Key As String
		Public Text As String

		Public Overrides Function ToString() As String
			Return Text
		End Function

		Public Sub New(ByVal Key As String, ByVal Text As String)
			Me.Key = Key
			Me.Text = Text
		End Sub
	End Class

	Public Property InsertType() As InsertTypeEnum
		Get
			' Any state other than New being checked reads as Existing, including neither button
			' being checked.
			If RadioButtonNew.Checked Then Return InsertTypeEnum.[New]
			Return InsertTypeEnum.Existing
		End Get
		Set(ByVal value As InsertTypeEnum)
			Select Case value
				Case InsertTypeEnum.[New]
					RadioButtonNew.Checked = True
				Case InsertTypeEnum.Existing
					RadioButtonExisting.Checked = True
			End Select
		End Set
	End Property

	Public Function GetSelectedKey() As String
		' Returns Nothing when no entry is selected, as happens with an empty list.
		If (Not (ListBoxExistingItems.SelectedItem Is Nothing)) Then
			Return CType(ListBoxExistingItems.SelectedItem, KeyedListboxItem).Key
		Else
			Return Nothing
		End If
	End Function

	Public Property CanSelectExisting() As Boolean
		Get
			Return RadioButtonExisting.Enabled
		End Get
		Set(ByVal value As Boolean)
			RadioButtonExisting.Enabled = value
			' Disabling Existing falls back to New if allowed; otherwise nothing stays checked and
			' OK is disabled. Re-enabling changes no selection.
			If Not value Then
				If (Not CanSelectNew) Then
					ButtonOk.Enabled = False
					RadioButtonExisting.Checked = False
				Else
					ButtonOk.Enabled = True
					RadioButtonNew.Checked = True
				End If
			End If
		End Set
	End Property

	Public Property CanSelectNew() As Boolean
		Get
			Return RadioButtonNew.Enabled
		End Get
		Set(ByVal value As Boolean)
			RadioButtonNew.Enabled = value
			If Not value Then
				If (Not CanSelectExisting) Then
					ButtonOk.Enabled = False
					RadioButtonNew.Checked = False
				Else
					ButtonOk.Enabled = True
					RadioButtonExisting.Checked = True
				End If
			End If
		End Set
	End Property

	Public WriteOnly Property ExistingItems() As Dictionary(Of String, String)
		Set(ByVal value As Dictionary(Of String, String))
			' Entries are appended to any already present, in the dictionary's enumeration order.
			For Each item As KeyValuePair(Of String, String) In value
				ListBoxExistingItems.Items.Add(New KeyedListboxItem(item.Key, item.Value))
			Next
			If ListBoxExistingItems.Items.Count > 0 Then
				ListBoxExistingItems.SelectedIndex = 0
			Else
				' An empty dictionary turns the Existing option off, which selects New when that
				' is allowed.
				CanSelectExisting = False
			End If
		End Set
	End Property

	Public Property Title() As String
		Get
			Return TextBoxTitle.Text
		End Get
		Set(ByVal value As String)
			TextBoxTitle.Text = value
		End Set
	End Property

	Public Property Image() As Image
		Get
			Return PictureBoxImage.Image
		End Get
		Set(ByVal value As Image)
			PictureBoxImage.Image = value
		End Set
	End Property

	Private Sub FormInsert_FontChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FontChanged
		' The heading label is drawn 4 points larger than the form font; Load assigns Font, so
		' this runs on every display.
		LabelTitle.Font = GetFont(Font, 4)
	End Sub

	Private Shared Function GetFont(ByVal Font As Font, _
	  ByVal SizeOffset As Integer, _
	  Optional ByVal Style As FontStyle = FontStyle.Regular) As Font
		Try
			' Some families lack a Regular face and throw ArgumentException here, so the retry
			' uses the source font's own style.
			Return New Font(Font.FontFamily, Font.Size + SizeOffset, Style)
		Catch ex As ArgumentException
			Return New Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
		End Try
	End Function

	Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOk.Click
		Me.DialogResult = Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
		' Closing without setting DialogResult leaves a ShowDialog caller seeing Cancel.
		Me.Close()
	End Sub

	Private Sub RadioButtonExisting_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButtonExisting.CheckedChanged
		' The list is usable only while Existing is chosen, just as the title box follows New.
		ListBoxExistingItems.Enabled = RadioButtonExisting.Checked
	End Sub

	Private Sub RadioButtonNew_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButtonNew.CheckedChanged
		TextBoxTitle.Enabled = RadioButtonNew.Checked
	End Sub

	Private Sub FormInsert_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		Font = System.Drawing.SystemFonts.IconTitleFont
		Text = Windows.Forms.Application.ProductName
	End Sub

	Private Sub ListBoxExistingItems_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListBoxExistingItems.DoubleClick
		' A double-click accepts the dialog only when an entry is actually selected.
		If (ListBoxExistingItems.SelectedIndex >= 0) Then
			Me.DialogResult = Windows.Forms.DialogResult.OK
			Me.Close()
		End If
	End Sub
End Class
