' Wizard step for choosing an output folder, either typed into a text box or picked with a folder
' browser. On load it defaults to a "Charts" folder under My Documents. Validate checks the path
' in a fixed order: not empty, no forward slash, no invalid path characters, then that it exists,
' offering to create it if missing. Each failed check shows a message and throws
' ValidateException, so only a path that passes every check reaches the base validation.
Option Explicit On
Option Strict On

Imports System.IO
Imports Renvetro.Wizard

Public Class SelectFolder
    Inherits WizardStepView

    ''' <summary>
    ''' Reads and writes the text box directly, so the property keeps no separate state.
    ''' </summary>
    Public Property SelectedFolder() As String
        Get
            Return TextBoxFolder.Text
        End Get
        Set(ByVal value As String)
            TextBoxFolder.Text = value
        End Set
    End Property

    Private Sub ButtonBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBrowse.Click
        ' Opening the dialog at the typed folder keeps the user's place; a cancelled dialog leaves
        ' the text unchanged.
        FolderBrowserDialog.SelectedPath = TextBoxFolder.Text
        If FolderBrowserDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextBoxFolder.Text = FolderBrowserDialog.SelectedPath
        End If
    End Sub

    Public Overrides Sub Validate()
        If String.IsNullOrEmpty(SelectedFolder) Then
            MessageBox.Show("Please enter or browse for a directory before proceeding.", Me.Title)
            Throw New ValidateException()
        End If

        ' Where the separator is a backslash, only backslash-separated paths pass, so a path like
        ' "C:/Exports" is refused.
        If SelectedFolder.Contains("/") AndAlso Path.DirectorySeparatorChar <> "/"c Then
            MessageBox.Show("The path you entered cannot contain a forward slash. Please choose a different name or location.", Me.Title)
            Throw New ValidateException()
        End If

        Dim submittedPath As String = SelectedFolder
        For Each c In Path.GetInvalidPathChars
            If submittedPath.Contains(c) Then
                MessageBox.Show("The path you entered contains an invalid character. Please choose a different location.", Me.Title)
                Throw New ValidateException()
            End If
        Next
        submittedPath = Nothing


        ' This runs after the character checks, so DirectoryExists and CreateDirectory only
        ' receive paths that passed them.
        If My.Computer.FileSystem.DirectoryExists(SelectedFolder) = False Then
            If MessageBox.Show("Directory does not exist. Create?", Me.Title, MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK Then
                Try
                    My.Computer.FileSystem.CreateDirectory(SelectedFolder)
                Catch ex As Exception
                    MessageBox.Show("The directory could not be created. " & ex.Message, Me.Title)
                    Throw New ValidateException
                End Try
            Else
                ' Declining to create the folder also stops the wizard from advancing.
                Throw New ValidateException()
            End If
        End If

        MyBase.Validate()
    End Sub

    Private Sub SelectFolder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs on Load, so it replaces any folder assigned through SelectedFolder before the
        ' control loaded.
        SelectedFolder = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "Charts")
    End Sub

End Class
