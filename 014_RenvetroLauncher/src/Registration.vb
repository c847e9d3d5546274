Imports Microsoft.Win32

Namespace Registration

    ''' <summary>
    ''' Where an installed product says how it is started. Each product's install key (the one
    ''' Product.Version reads: HKLM\Software\Contoso Labs\CoreX\&lt;product&gt;, or its Wow6432Node twin for
    ''' 32-bit installs on 64-bit Windows) holds the program to run in its CommandLine value.
    ''' </summary>
    Public Class Registration

        ''' <summary>
        ''' The program registered for the product, or Nothing when the product is not installed.
        ''' </summary>
        Public Shared Function GetCommandLine(ByVal ProductId As String) As String
            Using SoftwareKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Contoso Labs\CoreX\" & ProductId)
                If SoftwareKey Is Nothing Then
                    Return CStr(Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Wow6432Node\Contoso Labs\CoreX\" & ProductId, "CommandLine", Nothing))
                End If
                Return CStr(SoftwareKey.GetValue("CommandLine"))
            End Using
        End Function

    End Class

End Namespace
