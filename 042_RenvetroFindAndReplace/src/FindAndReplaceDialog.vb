' Form that drives a find-and-replace command held in the Command property. Each search copies the
' find text, and for replace-all the replacement text, into the command and then calls
' PerformFindText. The Command setter loads the three option checkboxes from the command, and
' their CheckedChanged handlers write any change back. Command must be set before the buttons or
' FindText are used, because those paths use it without a null check. Cancelling or closing the
' form clears the command whenever it implements IClearable.
Imports Renvetro.Data
Imports Renvetro.Data.Command
Imports System.Windows.Forms

Public Class FindAndReplaceDialog
    Private _command As FindAndReplaceCommand
    Private _findText As String


    Private Sub Find_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Find_Button.Click

        ' Once the command reports Finished, the form hides before the message box appears, so the
        ' box is not shown over the dialog, and then closes.
        Me.Command.FindText = Me.uxFind.Text

        Me.Command.PerformFindText()

        If Me.Command.Finished Then
            Me.Hide()
            MessageBox.Show("The search is finished.", "Find and Replace", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End If

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Close raises FormClosing, which clears the command as well, so every way of closing the
        ' form leaves the command cleared.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        If TypeOf Me.Command Is IClearable Then
            DirectCast(Me.Command, IClearable).Clear()
        End If


        Me.Close()

    End Sub

#Region " Properties "
    Public Property FindText() As String
        Get
            Return Me.uxFind.Text
        End Get
        Set(ByVal value As String)
            Me.uxFind.Text = value
            ' The replace button needs both non-empty text and a browser to replace into. For
            ' example, setting the text to "abc" while no browser is set leaves it disabled.
            If value IsNot Nothing AndAlso value <> "" AndAlso Me.Command.WebBrowser IsNot Nothing Then
                Me.Button1.Enabled = True
            Else
                Me.Button1.Enabled = False
            End If
        End Set
    End Property


    Public Property ReplacementText() As String
        Get
            Return Me.uxReplaceWith.Text
        End Get
        Set(ByVal value As String)
            Me.uxReplaceWith.Text = value
        End Set
    End Property
#End Region

    Private Sub FindDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If TypeOf Me.Command Is IClearable Then
            DirectCast(Me.Command, IClearable).Clear()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click


        ' Replaces only the range currently selected in the browser, then sets the browser's Tag
        ' to "dirty".
        Dim rgCurrentSelection As mshtml.IHTMLTxtRange = CommandVisitorBase.GetSelectedRange(Me.Command.WebBrowser)

        rgCurrentSelection.text = Me.ReplacementText

        Me.Command.WebBrowser.Tag = "dirty"

    End Sub

#Region " Properties "
    Public Property Command() As FindAndReplaceCommand
        Get
            Return _command
        End Get
        Set(ByVal value As FindAndReplaceCommand)
            _command = value

            ' "Current item only" is the inverse of UseFindAll. Setting Checked here raises
            ' CheckedChanged, which writes the same value back, because _command is already
            ' assigned.
            Me.uxCurrentItemOnly.Checked = Not _command.UseFindAll

            Me.uxMatchCase.Checked = _command.UseMatchCase

            Me.uxWholeWordsonly.Checked = _command.UseWholeWords
        End Set
    End Property
#End Region

    Private Sub uxCurrentItemOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxCurrentItemOnly.CheckedChanged
        If _command IsNot Nothing Then
            _command.UseFindAll = Not Me.uxCurrentItemOnly.Checked
        End If
    End Sub

    Private Sub uxMatchCase_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxMatchCase.CheckedChanged
        If _command IsNot Nothing Then
            _command.UseMatchCase = Me.uxMatchCase.Checked
        End If
    End Sub

    Private Sub uxWholeWordsonly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxWholeWordsonly.CheckedChanged
        If _command IsNot Nothing Then
            _command.UseWholeWords = Me.uxWholeWordsonly.Checked
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Replace-all is on only for this one search and is reset afterwards, so a later Find
        ' click selects matches instead of replacing them. The command's start node is then
        ' cleared.
        Me.Command.UseReplaceAll = True
        Me.Command.FindText = Me.uxFind.Text
        Me.Command.ReplacementText = Me.uxReplaceWith.Text
        Me.Command.PerformFindText()
        Me.Command.UseReplaceAll = False

        Me.Command.SetStartNode(Nothing, Nothing)
    End Sub

    Private Sub uxFind_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxFind.TextChanged

        ' Empty text disables all three buttons. With text present, Button1 is enabled only when a
        ' browser exists; otherwise it keeps its previous state.
        If Me.uxFind.Text.Length > 0 Then

            If Me.Command.WebBrowser IsNot Nothing Then
                Me.Button1.Enabled = True
            End If
            Me.Button2.Enabled = True

            Me.Find_Button.Enabled = True
        Else
            Me.Button1.Enabled = False
            Me.Button2.Enabled = False

            Me.Find_Button.Enabled = False
        End If

    End Sub
End Class
