' Shows a dialog that either inserts a new HTML table into a WebBrowser's document or edits the
' table returned by WebBrowserInsertTableCommand.GetTableElement. Initialize must run first: it
' stores the browser and the mode and, when editing, fills the controls from the table's current
' attributes. OK_Button_Click then chooses between InsertNewTable, which builds markup and pastes
' it at the selection, and UpdateExistingTable, which changes the stored table element in place.
' Both read the same controls, so the dialog round-trips rows, columns, alignment, border,
' padding, spacing and width.
Imports mshtml

Public Class WebBrowserTableDialog

    Public Sub Initialize(ByVal webBrowser As System.Windows.Forms.WebBrowser, ByVal editExistingTable As Boolean)
        _webBrowser = webBrowser
        _editExistingTable = editExistingTable

        If editExistingTable Then

            Me.Text = "Edit Table"
            _tableElement = WebBrowserInsertTableCommand.GetTableElement(webBrowser)

            With _tableElement
                Me.uxRows.Value = .rows.length

                Dim row As IHTMLTableRow
                ' Column count is taken from the first row only, so a table with no rows leaves
                ' the column control at its default.
                If .rows.length > 0 Then
                    row = .rows.item(Nothing, 0)
                    Me.uxColumns.Value = row.cells.length
                End If

                ' Any alignment other than left, center or right, including an empty one, is shown
                ' as Default.
                Select Case LCase$(.align)
                    Case "left"
                        Me.uxAlignment.Text = "Left"
                    Case "center"
                        Me.uxAlignment.Text = "Center"
                    Case "right"
                        Me.uxAlignment.Text = "Right"
                    Case Else
                        Me.uxAlignment.Text = "Default"
                End Select

                ' Attributes that come back empty are skipped so the controls keep their defaults.
                If .border.ToString <> "" Then Me.uxBorderSize.Value = .border.ToString
                If .cellPadding.ToString <> "" Then Me.uxCellPadding.Value = .cellPadding.ToString
                If .cellSpacing.ToString <> "" Then Me.uxCellSpacing.Value = .cellSpacing.ToString

                ' A width such as "50%" selects Percent and stores 50; a plain width is clamped to
                ' the control's Maximum, so "1200" becomes 1000 when the limit is 1000, since
                ' NumericUpDown rejects values above Maximum.
                If InStr(.width.ToString, "%") Then
                    Me.uxWidthUnits.Text = "Percent"
                    Me.uxWidth.Value = Replace(.width.ToString, "%", "")
                ElseIf .width.ToString <> "" Then
                    Me.uxWidthUnits.Text = "Pixels"
                    Me.uxWidth.Value = Math.Min(CDec(.width.ToString), Me.uxWidth.Maximum)
                End If
            End With
        End If
    End Sub

    Private _editExistingTable As Boolean
    Private _tableElement As IHTMLTable

    Private _webBrowser As System.Windows.Forms.WebBrowser

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' DialogResult is set before the table work so the caller sees OK once Close runs.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        If Me.EditExistingTable Then
            Me.UpdateExistingTable()
        Else
            Me.InsertNewTable()
        End If

        Me.Close()
    End Sub

    Private Sub InsertNewTable()

        Dim properties As String = "style=""FONT-SIZE: 1em"""
        Dim align As String
        If Me.uxAlignment.Text <> "Default" Then
            align = " align=" & Me.uxAlignment.Text
        Else
            align = ""
        End If

        If Me.uxWidthUnits.Text = "Percent" Then
            ' For Border 1, Center, width 50 percent, spacing 2 and padding 2 this yields:
            ' style="FONT-SIZE: 1em" border=1 align=Center width=50% cellSpacing=2 cellPadding=2.
            properties &= " border=" & Me.uxBorderSize.Text & align & " width=" & Me.uxWidth.Text & "% cellSpacing=" & Me.uxCellSpacing.Text & " cellPadding=" & Me.uxCellPadding.Text
        Else
            properties &= " border=" & Me.uxBorderSize.Text & align & " width=" & Me.uxWidth.Text & " cellSpacing=" & Me.uxCellSpacing.Text & " cellPadding=" & Me.uxCellPadding.Text
        End If

        Dim html As String = "<TABLE " & properties & ">"
        ' Each row gets the chosen number of empty cells on its own line, and a BR follows the
        ' table.
        For Row As Integer = 1 To Me.uxRows.Value
            html &= ControlChars.NewLine & "<TR>"
            For Col As Integer = 1 To Me.uxColumns.Value
                html &= "<TD></TD>"
            Next Col
            html &= "</TR>"
        Next Row
        html &= ControlChars.NewLine & "</TABLE><BR>"

        If Me._editExistingTable Then
        Else
            Dim doc As IHTMLDocument2 = Me.WebBrowser.Document.DomDocument
            Dim range As IHTMLTxtRange = doc.selection.createRange
            ' Collapsing to the start puts the table before any selected content instead of
            ' replacing it.
            range.collapse(True)
            range.pasteHTML(html)
            range = Nothing
        End If
    End Sub

    Private Sub UpdateExistingTable()
        Dim c As Integer
        Dim r As Integer

        With Me._tableElement
            ' The counter c only counts passes: going from 3 rows to 5 runs for c = 4 and 5,
            ' giving two inserts, and going from 5 to 3 runs for c = 5 and 4, giving two deletes.
            If (.rows.length < Me.uxRows.Value) Then
                For c = .rows.length + 1 To Me.uxRows.Value
                    .insertRow()
                Next
            ElseIf (.rows.length > Me.uxRows.Value) Then
                For c = .rows.length To Me.uxRows.Value + 1 Step -1
                    .deleteRow()
                Next
            End If

            Dim row As IHTMLTableRow
            For r = 0 To .rows.length - 1
                row = .rows.item(r, Nothing)
                ' Each row is padded or trimmed to the column count on its own, so rows that had
                ' different cell counts all end up the same width.
                If (row.cells.length < Uxcolumns.Value) Then
                    For c = row.cells.length + 1 To Uxcolumns.Value
                        row.insertCell()
                    Next
                ElseIf (row.cells.length > Uxcolumns.Value) Then
                    For c = row.cells.length To Uxcolumns.Value + 1 Step -1
                        row.deleteCell()
                    Next
                End If
            Next

            row = Nothing

            ' Default is written as an explicit left alignment rather than clearing the attribute.
            If Me.uxAlignment.Text <> "Default" Then
                .align = LCase$(Me.uxAlignment.Text)
            Else
                .align = LCase$("left")
            End If

            .border = Me.uxBorderSize.Value.ToString
            .cellPadding = Me.uxCellPadding.Value.ToString
            .cellSpacing = Me.uxCellSpacing.Value.ToString
            ' Percent mode appends "%" to the number, matching the format that Initialize parses
            ' back.
            If Me.uxWidthUnits.Text = "Percent" Then
                .width = Me.uxWidth.Value.ToString & "%"
            Else
                .width = Me.uxWidth.Value.ToString
            End If
        End With
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click

    End Sub

    Private Sub uxWidthUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxWidthUnits.SelectedIndexChanged
        ' The width is capped at 100 when switching to Percent, while Pixels allows up to 1000.
        If Me.uxWidthUnits.SelectedItem Is "Percent" Then
            If Me.uxWidth.Value > 100 Then Me.uxWidth.Value = 100
            Me.uxWidth.Maximum = 100
        Else
            Me.uxWidth.Maximum = 1000
        End If
    End Sub


    Public ReadOnly Property EditExistingTable() As Boolean
        Get
            Return _editExistingTable
        End Get
    End Property

    ''' <summary>
    ''' InsertNewTable reads the browser's DOM document through this property to find the selection.
    ''' </summary>
    Public ReadOnly Property WebBrowser() As System.Windows.Forms.WebBrowser
        Get
            Return Me._webBrowser
        End Get
    End Property

End Class
