' Checks whether a PDF handler is registered and opens PDFs through the shell. Detection looks for
' the application/pdf MIME entry under HKEY_CLASSES_ROOT. If the entry is absent, a warning dialog
' is shown: OK lets the caller proceed, and its don't-show-again option clears the caller's ByRef
' flag so later checks skip the test. WarnAndLaunchPdf runs the check and then the launch.
Imports Microsoft.Win32

Public Class AcrobatHelper

    Public Shared Sub WarnAndLaunchPdf(ByVal Parent As Object, ByRef AcrobatWarning As Boolean, ByVal Url As String)
        If CheckForAcrobat(Parent, AcrobatWarning) Then LaunchPdf(Url)
    End Sub

    Public Shared Function CheckForAcrobat(ByVal Parent As Object, ByRef AcrobatWarning As Boolean) As Boolean
        Const _Message As String = "Adobe Reader was not detected but is required for this feature to work properly. Download the latest version from" & " http://www.adobe.com/products/reader."
        Dim msg As SuperMessageBox
        Dim Owner As System.Windows.Forms.IWin32Window

        ' When AcrobatWarning is False, no check is made and True is returned.
        If AcrobatWarning Then
            'Check for reader in the registry 
            Dim key As RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("MIME\Database\Content Type\application/pdf", False)
            ' The key is only tested for presence, so it is closed at once; the variable stays
            ' non-Nothing for the test below.
            If key IsNot Nothing Then key.Close()
            If key Is Nothing Then
                msg = New SuperMessageBox
                msg.Description = _Message
                msg.Text = "Adobe Reader Required"
                ' The dialog gets an owner only when Parent is a window.
                If TypeOf Parent Is System.Windows.Forms.IWin32Window Then
                    Owner = Parent
                Else
                    Owner = Nothing
                End If
                Try
                    If msg.ShowDialog(Owner) = DialogResult.OK Then
                        If msg.DontShowAgain Then
                            AcrobatWarning = False
                        End If
                    Else
                        ' Any result other than OK returns False, so WarnAndLaunchPdf does not
                        ' open the file.
                        Return False
                    End If
                Finally
                    msg.Dispose()
                End Try
            End If
        End If

        Return True

    End Function

    Public Shared Sub LaunchPdf(ByVal Url As String)
        ' The URL is handed to the shell, which opens it with its associated program.
        Process.Start(Url)
    End Sub

End Class
