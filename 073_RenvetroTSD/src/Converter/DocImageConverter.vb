' Turns raw image bytes into an Image by reading them through a memory stream. A zero-length array
' yields a 1 by 1 bitmap instead.
Imports System.Drawing
Imports System.IO

Namespace Converter

    Public Class DocImageConverter

        Public Shared Function ConvertByteArrayToImage(ByVal imageContent() As Byte, ByVal format As System.Drawing.Imaging.ImageFormat) As Image
            If imageContent.Length > 0 Then
                Dim myImage As Image = Nothing

                If imageContent IsNot Nothing Then

                    Dim memoryStream As New System.IO.MemoryStream(imageContent)

                    If memoryStream IsNot Nothing Then
                        myImage = Image.FromStream(memoryStream)

                    End If

                End If


                Return myImage


            End If

            ' This line is reached only for a zero-length array, so callers get a placeholder
            ' image rather than Nothing.
            Return New Bitmap(1, 1)
        End Function

    End Class

End Namespace
