Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts the remembered login for the current Windows user, so the saved settings hold no
''' readable e-mail address or password.
''' </summary>
Friend NotInheritable Class Cryptor

    Private Sub New()
    End Sub

    Public Shared Function EncryptSecret(ByVal Secret As String) As Byte()
        Return ProtectedData.Protect(Encoding.UTF8.GetBytes(Secret), Nothing, DataProtectionScope.CurrentUser)
    End Function

    Public Shared Function DecryptSecret(ByVal Secret As Byte()) As String
        Return Encoding.UTF8.GetString(ProtectedData.Unprotect(Secret, Nothing, DataProtectionScope.CurrentUser))
    End Function

End Class
