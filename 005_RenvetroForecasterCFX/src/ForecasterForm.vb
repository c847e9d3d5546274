' Hosts a forecaster control and drives its RangeItem's edit cycle: Reset cancels edits, clears
' the selected rows and restarts editing; OK saves and returns DialogResult.OK; Cancel discards
' edits and hides the form.
Imports Renvetro.Tables
Public Class ForecasterForm
    Inherits Form
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub
    Public WithEvents myRows As RowCollection
    Public ReadOnly Property ForecasterControl() As IForecasterControl
        Get
            Return ForecasterControl1
        End Get
    End Property

#Region " Event Handlers "

    Private Sub Reset_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Reset_Button.Click
        ForecasterControl1.RangeItem.CancelEdit()
        ForecasterControl1.RangeItem.SelectedRows = Nothing
        ' Editing restarts after the cancel so the cleared range stays editable.
        ForecasterControl1.RangeItem.BeginEdit()
        ForecasterControl1.Refresh()

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Lowercasing first makes the match case-insensitive, so an ID such as "Q1_Actual" also
        ' clears Column001 on every row before saving.
        If ForecasterControl1.RangeItem.ID.ToLower.Contains("actual") Then  '  resets prior allocations subsequent to actual
            Dim r As Row
            For Each r In ForecasterControl1.RangeItem.Rows
                r.Column001 = Nothing
            Next
        End If
        ForecasterControl1.RangeItem.Save()
        ' Setting DialogResult closes a modally shown form.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ForecasterControl1.RangeItem.CancelEdit()
        Me.Hide()
    End Sub
    Private Sub myRows_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles myRows.ListChanged

        MsgBox("list changed")
    End Sub
#End Region
End Class
