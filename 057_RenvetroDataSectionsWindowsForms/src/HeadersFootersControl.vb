''' <summary>
''' A Windows Forms user control that edits either the header or the footer of a SectionItem. It
''' binds three text boxes to the left, center and right text, offers a combo box for the
''' UseHeaderFooter mode and a font dialog, and has buttons that insert bracketed field tokens such
''' as [DATE]. Setting Item fills in a missing header, footer or font, picks the current
''' HeaderFooterItem from HeaderOrFooter and rebinds the controls, so HeaderOrFooter should be set
''' before Item. The key handlers treat a known token as one unit: typing inside it is blocked, and
''' Delete or Backspace removes the whole token. txtCurrBox follows the focused text box and is the
''' target of the insert buttons and key handlers.
''' </summary>
Public Class HeadersFootersControl
    Public Enum HeaderOrFooterEnum
        Header = 0
        Footer = 1
    End Enum

#Region " Private members "
    Private WithEvents _item As SectionItem
    Private _headerOrFooter As HeaderOrFooterEnum
    Private _currentHeaderFooterItem As HeaderFooterItem

    ''' <summary>
    ''' Snapshot of the active box's text, width and caret position, refreshed after each insert,
    ''' token removal and keypress.
    ''' </summary>
    Private Old_Text As String
    Private Old_Width As String
    Private Old_Loc As Integer
    ''' <summary>
    ''' Nothing until one of the three text boxes has had focus, and InsertField then asks the user
    ''' to click a box first; being WithEvents, its KeyDown and KeyPress handlers follow whichever
    ''' box it currently holds.
    ''' </summary>
    Private WithEvents txtCurrBox As TextBox

    ''' <summary>
    ''' Tokens that InsideField recognises as atomic fields; it also matches a literal
    ''' "[TOTALPAGES]", which no button here inserts.
    ''' </summary>
    Private Const FOOTERPAGENUMBER As String = "[PAGE#]"
    Private Const FOOTERTIME As String = "[TIME]"
    Private Const FOOTERDATE As String = "[DATE]"
#End Region

#Region " Public Properties "

    ''' <summary>
    ''' The item that will be bound to the ctrl
    ''' </summary>
    ''' <value>SectionItem</value>
    ''' <returns>SectionItem</returns>
    ''' <remarks>sets the databindings for this ctrl</remarks>
    Public Property Item() As SectionItem
        Get
            Return _item
        End Get
        Set(ByVal value As SectionItem)
            ' Item reads Nothing while the new value is bound, so the SelectedIndexChanged raised
            ' by InitializeBindings does not write the combo's value back into any item.
            _item = Nothing  ' Clear Item so nothing gets updated
            If Not value Is Nothing Then
                ' Defaults must exist before CurrentHeaderFooterItem is assigned, because its
                ' setter reads Font.Font right away.
                PrepassForFullHydration(value)
                If HeaderOrFooter = HeaderOrFooterEnum.Header Then
                    CurrentHeaderFooterItem = value.Header
                Else
                    CurrentHeaderFooterItem = value.Footer
                End If
                ' Runs after CurrentHeaderFooterItem is set, since the text box bindings point at
                ' that object.
                InitializeBindings(value)
            End If
            _item = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the combo's list and the three text bindings for the current header or footer; it
    ''' is called only from the Item setter.
    ''' </summary>
    Private Sub InitializeBindings(ByVal item As SectionItem)

        If Not item Is Nothing Then

            uxUseHeaderFooter.DisplayMember = "DisplayText"
            uxUseHeaderFooter.ValueMember = "Value"
            If _headerOrFooter = HeaderOrFooterEnum.Header Then
                ' The same enum is listed with header or footer resources, so only the display
                ' text differs between the two modes.
                uxUseHeaderFooter.DataSource = ConvertEnumForBinding.CreateList(New HeaderFooterItem.UseHeaderFooterEnum, My.Resources.HeaderResources.ResourceManager)
                ' Setting SelectedValue raises SelectedIndexChanged, which sets which panels are
                ' enabled for the stored mode.
                uxUseHeaderFooter.SelectedValue = item.Header.UseHeaderFooter
            Else
                uxUseHeaderFooter.DataSource = ConvertEnumForBinding.CreateList(New HeaderFooterItem.UseHeaderFooterEnum, My.Resources.FooterResources.ResourceManager)
                uxUseHeaderFooter.SelectedValue = item.Footer.UseHeaderFooter
            End If

            ' Clearing first avoids adding a second binding to the Text property when Item is set
            ' again, which WinForms rejects.
            uxTextLeft.DataBindings.Clear()
            uxTextLeft.DataBindings.Add(New Binding("Text", CurrentHeaderFooterItem, "TextLeft", True))

            uxTextCenter.DataBindings.Clear()
            uxTextCenter.DataBindings.Add(New Binding("Text", CurrentHeaderFooterItem, "TextCenter", True))

            uxTextRight.DataBindings.Clear()
            uxTextRight.DataBindings.Add(New Binding("Text", CurrentHeaderFooterItem, "TextRight", True))

            If _headerOrFooter = HeaderOrFooterEnum.Header Then
                uxOptionsLabel.Text = My.Resources.HeaderResources.Options
            Else
                uxOptionsLabel.Text = My.Resources.FooterResources.Options
            End If

        End If



    End Sub

    ''' <summary>
    ''' Fills in only what is missing: a header with a center title, a footer with "Page [PAGE#]" on
    ''' the right, and Arial fonts at 14 for the header and 10 for the footer; existing values are
    ''' left alone.
    ''' </summary>
    Private Sub PrepassForFullHydration(ByRef value As SectionItem)
        If value.Header Is Nothing Then
            value.Header = New HeaderFooterItem("", "My Plan Title", "")
        End If

        If value.Footer Is Nothing Then
            value.Footer = New HeaderFooterItem("", "", "Page [PAGE#]")
        End If

        If value.Header.Font Is Nothing Then
            value.Header.Font = New Renvetro.Data.Styles.StyleFont("Arial", "14", False, False)
        End If

        If value.Footer.Font Is Nothing Then
            value.Footer.Font = New Renvetro.Data.Styles.StyleFont("Arial", "10", False, False)
        End If
    End Sub

    ''' <summary>
    ''' The header or footer item being edited
    ''' </summary>
    ''' <remarks>Applies its font to the text boxes</remarks>
    Public Property CurrentHeaderFooterItem() As HeaderFooterItem
        Get
            Return _currentHeaderFooterItem
        End Get
        Set(ByVal value As HeaderFooterItem)
            _currentHeaderFooterItem = value
            ApplyFontToUXcontrols()
        End Set
    End Property

    ''' <summary>
    ''' Copies the item's font to all three text boxes and shows its description; nothing changes
    ''' when there is no current item or its Font.Font is Nothing.
    ''' </summary>
    Private Sub ApplyFontToUXcontrols()
        If Not _currentHeaderFooterItem Is Nothing Then
            Dim f As Font = _currentHeaderFooterItem.Font.Font
            If Not f Is Nothing Then

                uxFontDescription.Text = GetFontDescription(f)
                uxTextCenter.Font = f
                uxTextLeft.Font = f
                uxTextRight.Font = f

                ' The split container is resized to one text box's height plus 2 pixels, so a
                ' larger font makes the edit row taller.
                SplitContainer1.Height = uxTextCenter.Height + 2
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the label text from name, style and point size, e.g. Arial in bold at 14 gives
    ''' "Arial, Bold, 14".
    ''' </summary>
    Private Function GetFontDescription(ByVal item As Font) As String
        Dim desc As String = item.Name

        If item.Bold And item.Italic Then
            desc &= ", Bold and Italic"
        ElseIf item.Bold Then
            desc &= ", Bold"
        ElseIf item.Italic Then
            desc &= ", Italic"
        Else
            desc &= ", Normal"
        End If

        desc &= ", " & item.Size.ToString()

        Return desc
    End Function

    ''' <summary>
    ''' Set or get whether we are doing the header or the footer within the section
    ''' </summary>
    ''' <remarks>Sets the CurrentHeaderFooterItem</remarks>
    Public Property HeaderOrFooter() As HeaderOrFooterEnum
        Get
            Return _headerOrFooter
        End Get
        Set(ByVal value As HeaderOrFooterEnum)
            ' Switches only CurrentHeaderFooterItem and its font; the text bindings and combo list
            ' keep the previous mode until Item is set again.
            _headerOrFooter = value

            If Not Item Is Nothing Then

                If value = HeaderOrFooterEnum.Header Then
                    CurrentHeaderFooterItem = Item.Header
                Else
                    CurrentHeaderFooterItem = Item.Footer
                End If

            End If

        End Set
    End Property

#End Region

#Region " Private Methods "

    Private Sub uxModifyFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxModifyFont.Click
        With FontDialog1
            ' The dialog limits the chosen size to 6 to 36 points and hides the color and effects
            ' options.
            .MinSize = 6
            .MaxSize = 36
            .ShowColor = False
            .ShowEffects = False

            ' Preloading the current font is best effort; any failure, such as no current item
            ' yet, is ignored and the dialog opens with its own default.
            Try
                .Font = _currentHeaderFooterItem.Font.Font
            Catch : End Try

            Try
                If .ShowDialog() = DialogResult.OK Then
                    If Not _currentHeaderFooterItem Is Nothing Then
                        _currentHeaderFooterItem.Font.Font = .Font
                        ApplyFontToUXcontrols()
                    End If
                End If
            Catch ex As Exception
            End Try

        End With

    End Sub

    Private Sub uxUseHeaderFooter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxUseHeaderFooter.SelectedIndexChanged
        ' Index 0 enables only Panel3, index 1 disables all three, and index 2 enables all three;
        ' the positions follow the order of the list built by ConvertEnumForBinding.CreateList.
        Select Case uxUseHeaderFooter.SelectedIndex
            Case 1 : Panel2.Enabled = False : SplitContainer1.Enabled = False : Panel3.Enabled = False
            Case 0 : Panel2.Enabled = False : SplitContainer1.Enabled = False : Panel3.Enabled = True
            Case 2 : Panel2.Enabled = True : SplitContainer1.Enabled = True : Panel3.Enabled = True
        End Select

        ' The chosen mode is stored only once Item is set; during binding Item is Nothing, so
        ' nothing is written back.
        If Not Item Is Nothing Then
            If HeaderOrFooter = HeaderOrFooterEnum.Header Then
                Item.Header.UseHeaderFooter = CType(uxUseHeaderFooter.SelectedValue, HeaderFooterItem.UseHeaderFooterEnum)
            Else
                Item.Footer.UseHeaderFooter = CType(uxUseHeaderFooter.SelectedValue, HeaderFooterItem.UseHeaderFooterEnum)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splices the token in at the caret and selects it. Example: text "Page 1" with the caret at 5
    ''' gives ST "Page ", First 1, then "Page [DATE]" plus Mid(text, 6, 1) "1", so "Page [DATE]1"
    ''' with characters 5 to 10 selected.
    ''' </summary>
    Private Sub InsertField(ByVal insertMe As String, ByVal insertHere As TextBox)
        Dim ST As String
        Dim First As Integer
        Dim SpaceB4 As Integer


        If insertHere Is Nothing Then
            MsgBox("Please click where you want the insert to take place and then try again.", MsgBoxStyle.Information, "Where do you want the insert?")
            Exit Sub
        End If

        ' A caret inside a token refuses the insert; InsideField also reports true just after a
        ' closing "]", so a character "]" before the caret, or a caret at 0, still allows it.
        If InsideField(0, 0, insertHere) Then
            If insertHere.SelectionStart <> 0 Then 'wld be for 2 commands 1 where 0 selectionstart first letter of text to be replaced
                If Mid(insertHere.Text, insertHere.SelectionStart, 1) <> "]" Then
                    Exit Sub
                End If
            End If
        End If

        ' An empty box simply takes the token and the caret is not moved.
        If Len(insertHere.Text) = 0 Then
            insertHere.Text = insertMe
            InsertFieldKludge(insertHere)
            Exit Sub
        End If

        SpaceB4 = insertHere.SelectionStart

        ST = Mid(insertHere.Text, 1, insertHere.SelectionStart)
        First = Len(insertHere.Text) - Len(ST)  ' How many more chars

        ST = ST & insertMe

        If insertHere.SelectionStart < Len(insertHere.Text) Then
            ST = ST & Mid(insertHere.Text, insertHere.SelectionStart + 1, First)
        End If

        Old_Text = insertHere.Text
        Old_Width = insertHere.Width
        Old_Loc = insertHere.SelectionStart
        insertHere.Text = ST
        insertHere.SelectionStart = SpaceB4
        insertHere.SelectionLength = Len(insertMe)
        insertHere.Select()

        InsertFieldKludge(insertHere)
    End Sub

    ''' <summary>
    ''' Writes the box's new text straight to the matching property of the current item, so the item
    ''' holds text that was set in code without waiting for the binding to push it.
    ''' </summary>
    Private Sub InsertFieldKludge(ByVal insertHere As TextBox)

        'kludgey code:
        '   look at the various boxes if the text inserted was done in one, fill it to that controls
        '   datasource

        If Not Me.CurrentHeaderFooterItem Is Nothing Then
            If insertHere Is uxTextLeft Then
                Me.CurrentHeaderFooterItem.TextLeft = uxTextLeft.Text
            ElseIf insertHere Is uxTextCenter Then
                Me.CurrentHeaderFooterItem.TextCenter = uxTextCenter.Text
            ElseIf insertHere Is uxTextRight Then
                Me.CurrentHeaderFooterItem.TextRight = uxTextRight.Text
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns true when the caret sits in or right next to one of the known tokens, and passes
    ''' back the 1-based positions of its "[" and "]" in Start and Finish; these keep their found
    ''' values even when the result is false.
    ''' </summary>
    Public Function InsideField(ByRef Start As Integer, ByRef Finish As Integer, ByVal TextControl As TextBox) As Boolean
        Dim CNT As Integer
        Dim SomethingReturned As Boolean
        Dim TempSelStart As Integer
        Dim i As Integer
        Dim StartField As String
        Dim ReturnF As Integer
        Dim ReturnS As Integer

        If Len(TextControl.Text) = 0 Then
            Exit Function
        End If

        ' SelectionStart is 0-based while Mid is 1-based, so TempSelStart is the character just
        ' before the caret; a caret at 0 uses the first character.
        TempSelStart = TextControl.SelectionStart
        CNT = 0
        i = 1

        If TextControl.SelectionStart = 0 Then
            ' This is so if they in a space put on the first letter of the word
            TempSelStart = 1
        End If

        ' Stepping off a bracket under the caret lets the two scans start inside the token, so a
        ' caret just after "[" or just after "]" still counts as inside.
        If Mid(TextControl.Text, TempSelStart + CNT, 1) = "[" Then
            TempSelStart = TempSelStart + 1
        End If

        If Mid(TextControl.Text, TempSelStart + CNT, 1) = "]" Then
            TempSelStart = TempSelStart - 1
        End If

        ' Scans right for a "]" before reaching any "[", stopping at the end of the text.
        Do Until Mid(TextControl.Text, TempSelStart + CNT, 1) = "["
            If Len(TextControl.Text) < TempSelStart + CNT Then
                Exit Do
            End If
            If Mid(TextControl.Text, TempSelStart + CNT, 1) = "]" Then ' Ok now back up to find the "["
                SomethingReturned = True
                ReturnF = TempSelStart + CNT
                Exit Do
            End If
            CNT = CNT + 1
        Loop

        CNT = 0
        If SomethingReturned Then
            SomethingReturned = False
            ' Scans left for the matching "[" before reaching a "]" or running off the start of
            ' the text.
            Do Until Mid(TextControl.Text, TempSelStart + CNT, 1) = "]"
                If Mid(TextControl.Text, TempSelStart + CNT, 1) = "[" Then ' Ok now back up to find the "["
                    SomethingReturned = True
                    ReturnS = TempSelStart + CNT
                    Exit Do
                End If
                CNT = CNT - 1
                If TempSelStart + CNT = 0 Then
                    Exit Do
                End If
            Loop
        End If

        InsideField = False

        If SomethingReturned Then
            ' StartField starts as one space and grows by one per copied character, so it always
            ' ends with a trailing space, hence the " " added to each comparison. Example: "Page
            ' [PAGE#]" with the caret at 8 gives ReturnS 6, ReturnF 12 and "[PAGE#] ".
            StartField = " "
            For CNT = ReturnS To ReturnF
                StartField = StartField & " "
                Mid(StartField, i) = Mid(TextControl.Text, CNT, 1)
                i = i + 1
            Next CNT

            If StartField = FOOTERDATE & " " Then
                InsideField = True
            End If

            If StartField = FOOTERTIME & " " Then
                InsideField = True
            End If

            If StartField = FOOTERPAGENUMBER & " " Then
                InsideField = True
            End If

            If StartField = "[TOTALPAGES] " Then
                InsideField = True
            End If
        Else
            InsideField = False
        End If

        Start = ReturnS 'Left margin of field
        Finish = ReturnF ' Right margin of field
    End Function ' This function detects if the cusor is in the middle of a word.
    ' If it is a condition response is applied
    '*************************************************************************************************
    Private Sub TakeOut(ByVal Start As Integer, ByVal Finish As Integer)
        ' Rebuilds the focused box's text without the 1-based characters Start to Finish and
        ' leaves the caret where the token began. Example: "Page [PAGE#]" with Start 6 and Finish
        ' 12 removes 7 characters, giving "Page " with the caret at 5.
        Dim Loc As Integer
        Dim CNT As Integer, All_Text As String

        CNT = 0
        For Loc = 1 To Len(txtCurrBox.Text)
            If Loc >= Start And Loc <= Finish Then
                CNT = CNT + 1
            Else
                All_Text = All_Text & Space(1) ' Concatenate the string
                Mid(All_Text, Loc - CNT, 1) = Mid(txtCurrBox.Text, Loc, 1) ' Place the text
            End If
        Next Loc

        txtCurrBox.Text = All_Text
        txtCurrBox.SelectionStart = Finish - CNT
        txtCurrBox.SelectionLength = 0

        Old_Text = txtCurrBox.Text
        Old_Loc = txtCurrBox.SelectionStart
        Old_Width = txtCurrBox.Width

    End Sub

    Private Sub uxTextLeft_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxTextLeft.GotFocus
        txtCurrBox = uxTextLeft
    End Sub

    Private Sub uxTextRight_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxTextRight.GotFocus
        txtCurrBox = uxTextRight
    End Sub

    Private Sub uxTextCenter_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxTextCenter.GotFocus
        txtCurrBox = uxTextCenter
    End Sub

    Private Sub txtCurrBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCurrBox.KeyDown
        Dim Start As Integer, Finish As Integer

        ' A "[" right after the caret moves the caret into the token so InsideField finds it; a
        ' "]" just before the caret leaves Delete to the box, so the next character is deleted
        ' normally.
        If e.KeyValue = Keys.Delete Then 'Delete key
            Dim OrigStart As Integer = txtCurrBox.SelectionStart
            If Mid(txtCurrBox.Text, txtCurrBox.SelectionStart + 1, 1) = "[" Then
                txtCurrBox.SelectionStart = txtCurrBox.SelectionStart + 1
            ElseIf OrigStart <> 0 AndAlso Mid(txtCurrBox.Text, OrigStart, 1) = "]" Then
                Exit Sub
            End If

            If InsideField(Start, Finish, txtCurrBox) Then
                TakeOut(Start, Finish)
                e.Handled = True
            Else
                ' The caret goes back to where it was if no token was found.
                txtCurrBox.SelectionStart = OrigStart
            End If
        End If

    End Sub

    Private Sub txtCurrBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCurrBox.KeyPress
        ' Any runtime error in this handler is skipped and the key goes through.
        On Error Resume Next
        Dim Start As Integer, Finish As Integer

        If InsideField(Start, Finish, txtCurrBox) Then
            ' Backspace inside or just after a token removes the whole token, except with the
            ' caret at the very start.
            If e.KeyChar = ControlChars.Back AndAlso txtCurrBox.SelectionStart <> 0 Then ' This is the Backspace key
                TakeOut(Start, Finish) ' Then take it out of the field
                e.Handled = True
                Exit Sub
            Else
                ' Other keys inside a token are swallowed unless the character before the caret is
                ' "]" or the caret is at 0.
                If txtCurrBox.SelectionStart <> 0 Then 'wld be for 2 commands 1 where 0 selectionstart first letter of text to be replaced
                    If Mid(txtCurrBox.Text, txtCurrBox.SelectionStart, 1) <> "]" Then
                        e.Handled = True
                    End If
                End If
            End If
        End If


        Old_Text = txtCurrBox.Text ' Save the old stuff

        Old_Width = txtCurrBox.Width
        Old_Loc = txtCurrBox.SelectionStart

    End Sub

    Private Sub uxInsertDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxInsertDate.Click
        ' txtCurrBox can be Nothing here, and InsertField then shows its prompt instead of
        ' inserting.
        InsertField(FOOTERDATE, txtCurrBox)
    End Sub

    Private Sub uxInsertPageNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxInsertPageNumber.Click
        InsertField(FOOTERPAGENUMBER, txtCurrBox)
    End Sub

    Private Sub uxInsertTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxInsertTime.Click
        InsertField(FOOTERTIME, txtCurrBox)
    End Sub

#End Region

End Class
