' Collects search text and drives a FindCommand. Each OK click copies the text into the command
' and runs one search step. Once the command reports Finished, the dialog hides, announces
' completion and closes. Cancel and every form close clear the command.
Option Explicit On
Option Strict On

Public Class FindDialog

    ''' <summary>
    ''' Must be assigned before any button click or close, because every handler dereferences it.
    ''' </summary>
    Public Command As FindCommand

    Private _findText As String

#Region "Ouvintes"


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click


        Command.FindText = uxFind.Text
        Command.PerformFindText()
        ' Hiding first means the dialog is gone before the modal completion message appears.
        If (Command.Finished) Then
            Me.Hide()
            MessageBox.Show("The search is finished.", "Find", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Close()
        End If


    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click


        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Command.Clear()
        Close()


    End Sub

#End Region

#Region "Propriedades"
    ''' <summary>
    ''' Valor que deseja procurar
    ''' </summary>
    Public Property FindText() As String
        Get
            Return uxFind.Text
        End Get
        Set(ByVal value As String)
            uxFind.Text = value
        End Set
    End Property

#End Region

    Private Sub FindDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including Cancel, so Clear runs twice on that path.
        Command.Clear()

    End Sub

    Private Sub uxFind_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxFind.TextChanged

        ' OK is enabled only while the box holds text.
        If uxFind.Text.Length > 0 Then
            OK_Button.Enabled = True
        Else
            OK_Button.Enabled = False
        End If

    End Sub
End Class
