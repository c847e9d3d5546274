Imports System.ComponentModel

Namespace Global.Renvetro.Wizard.Views

    ''' <summary>
    ''' Wizard step that picks the file to import. OpenFileDialog holds the chosen file; browsing
    ''' to a file, or typing another name and moving on, raises NewFileSelected before Advancing.
    ''' </summary>
    Public Class SelectFile
        Inherits WizardStepView

        ''' <summary>
        ''' The event carries no arguments; handlers read the chosen path from
        ''' OpenFileDialog.FileName.
        ''' </summary>
        Public Event NewFileSelected()

        ''' <summary>
        ''' The dialog also acts as the record of the last accepted path, which Validate compares
        ''' against.
        ''' </summary>
        Public ReadOnly OpenFileDialog As New OpenFileDialog
        Private WithEvents TextBoxFile As New TextBox
        Private WithEvents ButtonBrowse As New Button

        Public Sub New()
            Title = "Select a File to Import"
            Dim Label As New Label With {.Text = "Import from file:", .AutoSize = True, .Location = New Point(3, 5)}
            TextBoxFile.SetBounds(3, 24, 334, 20)
            ' The text box stretches with the page, and the button stays pinned to the right.
            TextBoxFile.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            ButtonBrowse.SetBounds(343, 22, 75, 23)
            ButtonBrowse.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ButtonBrowse.Text = "Browse..."
            Size = New Size(418, 150)
            Controls.AddRange(New Control() {Label, TextBoxFile, ButtonBrowse})
        End Sub

        Private Sub ButtonBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonBrowse.Click
            ' The typed name seeds the dialog, so it opens at that file.
            OpenFileDialog.FileName = TextBoxFile.Text
            ' A cancelled dialog leaves both the text and the event untouched.
            If OpenFileDialog.ShowDialog = DialogResult.OK Then
                TextBoxFile.Text = OpenFileDialog.FileName
                RaiseEvent NewFileSelected()
            End If
        End Sub

        Public Overrides Sub Validate()
            ' The event fires only when the text differs from the stored path, so moving on after
            ' Browse without edits does not raise it a second time.
            If TextBoxFile.Text <> OpenFileDialog.FileName Then
                OpenFileDialog.FileName = TextBoxFile.Text
                RaiseEvent NewFileSelected()
            End If
            MyBase.Validate()
        End Sub
    End Class

End Namespace
