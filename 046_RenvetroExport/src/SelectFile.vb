' Wizard page where the user chooses an output file by typing a path or using a save dialog.
' Validate runs its checks in order: non-empty, no forward slash, valid directory characters,
' valid filename characters, then overwrite confirmation. Each failing check shows its own message
' and throws ValidateException, which keeps the page from advancing. The base validation runs only
' if every check passes. Setting DefaultFilename overwrites the text box with a sanitized name
' placed in My Documents.
Imports System.Windows.Forms
Imports System.IO
Imports Renvetro.Wizard
Imports Renvetro.Export.My.Resources
Imports System.Runtime.InteropServices

Public Class SelectFile

    Public Property SelectedFile() As String
        Get
            Return Me.TextBoxFile.Text
        End Get
        Set(ByVal value As String)
            Me.TextBoxFile.Text = value
        End Set
    End Property

    Private Sub ButtonBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBrowse.Click
        ' Seeding the dialog with the current text makes it open at the file already entered.
        Me.SaveFileDialog.FileName = Me.TextBoxFile.Text
        If Me.SaveFileDialog.ShowDialog = DialogResult.OK Then
            Me.TextBoxFile.Text = Me.SaveFileDialog.FileName
        End If
    End Sub

    Public Overrides Sub Validate()
        If String.IsNullOrEmpty(Me.SelectedFile) Then
            MessageBox.Show("Please enter or browse for a file before proceeding.", Title)
            Throw New Wizard.ValidateException
        End If

        ' Path treats "/" as a directory separator, so the filename check below would never see
        ' it. Where "/" is the directory separator itself (under Mono), every path holds it.
        If Me.SelectedFile.Contains("/") AndAlso Path.DirectorySeparatorChar <> "/"c Then
            MessageBox.Show("The filename you entered cannot contain a forward slash. Please choose a different name or location.", Title)
            Throw New Wizard.ValidateException
        End If

        Dim dirname As String
        Try
            ' On .NET Framework, GetDirectoryName throws ArgumentException for malformed paths, so
            ' that case is reported as an invalid character.
            dirname = Path.GetDirectoryName(Me.SelectedFile)
        Catch ex As ArgumentException
            MessageBox.Show("The path you entered contains an invalid character. Please choose a different location.", Title)
            Throw New Wizard.ValidateException
        End Try
        ' dirname is Nothing for a root path, so the Nothing test avoids calling Contains on it.
        For Each ch As Char In Path.GetInvalidPathChars
            If dirname IsNot Nothing AndAlso dirname.Contains(ch) Then
                MessageBox.Show("The path you entered contains an invalid character. Please choose a different location.", Title)
                Throw New Wizard.ValidateException
            End If
        Next
        dirname = Nothing

        ' For a path ending in a separator, GetFileName returns an empty string, so the filename
        ' loop finds nothing invalid.
        Dim filename As String = Path.GetFileName(Me.SelectedFile)
        For Each ch As Char In Path.GetInvalidFileNameChars
            If filename.Contains(ch) Then
                MessageBox.Show("The filename you entered contains an invalid character. Please choose a different name.", Title)
                Throw New Wizard.ValidateException
            End If
        Next
        filename = Nothing

        If My.Computer.FileSystem.FileExists(SelectedFile) Then
            ' Cancel is the default button, so pressing Enter keeps the existing file. Only OK
            ' lets validation continue.
            If MessageBox.Show( _
                Path.GetFileName(Me.SelectedFile) & " already exists." & vbCrLf & _
                "Do you want to replace it?", _
                "Confirm Overwrite", _
                MessageBoxButtons.OKCancel, _
                MessageBoxIcon.Exclamation, _
                MessageBoxDefaultButton.Button2 _
                  ) = Windows.Forms.DialogResult.Cancel Then
                Throw New ValidateException
            End If
        End If


        MyBase.Validate()
    End Sub

    ''' <summary>
    ''' Strips every invalid filename character instead of rejecting the name. For example, on
    ''' Windows "a:b?c" becomes "abc". Nothing and empty strings are returned unchanged.
    ''' </summary>
    Private Shared Function SanitizeFilename(ByVal Filename As String) As String
        If Not String.IsNullOrEmpty(Filename) Then
            For Each c As Char In Path.GetInvalidFileNameChars
                Filename = Filename.Replace(c, String.Empty)
            Next
        End If
        Return Filename
    End Function
#Region "Advanced"
#Region "Setting the starting filename"
    Private _DefaultFilename As String
    Public Property DefaultFilename() As String
        Get
            Return _DefaultFilename
        End Get
        Set(ByVal value As String)
            _DefaultFilename = value
            ' _DefaultFilename keeps the unsanitized name, but the text box receives the sanitized
            ' one combined with My Documents.
            Me.SelectedFile = Path.Combine( _
                My.Computer.FileSystem.SpecialDirectories.MyDocuments, _
                SanitizeFilename(_DefaultFilename) _
              )
        End Set
    End Property
#End Region
#End Region

End Class
