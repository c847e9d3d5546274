' Scales an image onto a new bitmap of the requested size, raising any size of zero or below to 1.
' Height is the second argument and width the third.
Imports System.Drawing
Imports System.Web

Public Class ImageControl

    Public Shared Function Resize(ByVal imageSrc As Image, ByVal destHeight As Integer, ByVal destWidth As Integer) As Image

        If destWidth <= 0 Then
            destWidth = 1
        End If

        If destHeight <= 0 Then
            destHeight = 1
        End If

        Dim destBmp As New Bitmap(destWidth, destHeight)

        Using g As Graphics = Graphics.FromImage(destBmp)

            g.DrawImage(imageSrc, 0, 0, destBmp.Width + 1, destBmp.Height + 1)
        End Using

        Return destBmp

    End Function

End Class
