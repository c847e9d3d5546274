' Modal dialog that shows and sets the column width of a worksheet range, taking the workbook set
' lock around each read and each write.
Imports SpreadsheetGear

Public Class ColumnWidthDialog
    Dim _range As IRange
    
    Public Property Range() As IRange
        Get
            Return Me._range
        End Get
        Set(ByVal value As IRange)
            Me._range = value

            Try
                Range.WorkbookSet.GetLock()
                ' The width shown is read from the entire column of the assigned range, so Range
                ' must be set before the dialog is shown.
                Me.TextBox1.Text = value.EntireColumn.ColumnWidth
            Catch
            Finally
                Range.WorkbookSet.ReleaseLock()
            End Try
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' OK is set first so that Apply can reset it to None on failure. That keeps the dialog
        ' open with the error shown.
        Me.DialogResult = DialogResult.OK
        Me.Apply_Button_Click(sender, e)
        If Me.DialogResult = DialogResult.OK Then
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub Apply_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Apply_Button.Click

        Try
            Range.WorkbookSet.GetLock()
            ' Val reads the leading number in the text, so an empty box gives 0 and 12.5 gives
            ' 12.5.
            Range.EntireColumn.ColumnWidth = Val(Me.TextBox1.Text)
        Catch ex As Exception
            Me.DialogResult = DialogResult.None
            MessageBox.Show(ex.Message)
        Finally
            Range.WorkbookSet.ReleaseLock()
        End Try

    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim t As TextBox = CType(sender, TextBox)
        If Not _
            (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Or e.KeyChar = "." And t.Text.IndexOf(".") < 0) Then
            e.Handled = True
        End If
    End Sub
End Class
