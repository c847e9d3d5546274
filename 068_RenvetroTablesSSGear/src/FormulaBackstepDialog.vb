Public Class FormulaBackstepDialog

    ''' <summary>
    ''' Must be set before Go To, Return or a double-click is used.
    ''' </summary>
    Public FormulaBackstepCommand As Windows.Forms.FormulaBackstepCommand
    Private _namedRanges As String()
    Public TargetRangeReference As String

    Private Sub FormulaBackstepDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Construct a font on the fly for display, then use the Find
        ' and SelectionStart/SelectionFont properties to set the
        ' first occurrence in the string of that text to the font specified.
        ' If we wanted all occurrences, we could have had a "while not found" loop
        ' start the find process after the location of the find.  But that would
        ' be tacky display-wise -- you only want to place the exception points.
        Dim MainFont As Font = New Font(RichTextBox1.Font, FontStyle.Bold)
        ' Find ignores case by default, so "Go to" matches "Go To". Each word must stay in
        ' RichTextBox1's text; a missing word makes Find return -1, which SelectionStart rejects.
        RichTextBox1.SelectionStart = RichTextBox1.Find("Go to")
        RichTextBox1.SelectionFont = MainFont
        RichTextBox1.SelectionStart = RichTextBox1.Find("Return")
        RichTextBox1.SelectionFont = MainFont
        RichTextBox1.SelectionStart = RichTextBox1.Find("Close")
        RichTextBox1.SelectionFont = MainFont

    End Sub

    Private Sub GoTo_Button_Click(sender As System.Object, e As System.EventArgs) Handles GoTo_Button.Click
        ' Needs a selected item. NamedRanges selects the first entry whenever the list has items
        ' and disables this button when it is empty.
        TargetRangeReference = ListBox1.SelectedItem.ToString
        FormulaBackstepCommand.GoToRange(TargetRangeReference)
    End Sub

    Public Property SelectedFormula As String
        Get
            Return TextBox1.Text
        End Get
        Set(value As String)
            TextBox1.Text = value
        End Set
    End Property

    Public Property NamedRanges As String()
        Get
            Return _namedRanges
        End Get
        Set(value As String())
            _namedRanges = value
            ' Nothing keeps the current list items and button states.
            If value IsNot Nothing Then
                ' Loop through the values and load the listbox.
                ListBox1.Items.Clear()
                Dim cell As String
                For Each cell In value
                    ListBox1.Items.Add(cell)
                Next cell
                ' Select the first one if something is there
                If ListBox1.Items.Count > 0 Then
                    ListBox1.SelectedItem = ListBox1.Items(0)
                    GoTo_Button.Enabled = True
                    Return_Button.Enabled = True
                Else
                    GoTo_Button.Enabled = False
                    Return_Button.Enabled = False
                End If
            End If
        End Set
    End Property

    Private Sub ListBox1_DoubleClick(sender As System.Object, e As System.EventArgs) Handles ListBox1.DoubleClick
        If ListBox1.SelectedItem IsNot Nothing Then
            TargetRangeReference = ListBox1.SelectedItem.ToString
            FormulaBackstepCommand.GoToRange(TargetRangeReference)
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' Only records the target; moving to it happens on Go To or a double-click.
        If Me.FormulaBackstepCommand IsNot Nothing AndAlso ListBox1.SelectedItem IsNot Nothing Then
            TargetRangeReference = ListBox1.SelectedItem.ToString
        End If
    End Sub

    Private Sub Exit_Button_Click(sender As System.Object, e As System.EventArgs) Handles Exit_Button.Click
        ' Closes without ReturnToOriginalRange, so the sheet stays on the last cell reached.
        Me.Close()
    End Sub

    Private Sub Return_Button_Click(sender As System.Object, e As System.EventArgs) Handles Return_Button.Click
        FormulaBackstepCommand.ReturnToOriginalRange()
    End Sub
End Class
