' Draws a small black list bullet bitmap whose size comes from a font size. The font size is
' converted to pixels in place. A token edge of about a third of that size is derived from it. The
' shape is then drawn below a top offset of a third of the font size, minus one pixel.
Imports System.Drawing
Imports Renvetro.TSD.Entity.DocStyleEntity

Namespace Constant

    Public Class ImageResource

        Public Shared Function GetHTMLListImage(ByVal tokenType As Renvetro.TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.ListTokenType, ByVal fontSize As DocUnit) As Bitmap
            Dim listImage As Bitmap = Nothing
            ' ConvertTo changes the caller's DocUnit itself, so the passed font size is still in
            ' pixels after this call returns.
            fontSize.ConvertTo(Renvetro.TSD.Converter.SizeConverter.ConversionType.Pixel)
            Dim graphic As Graphics
            ' Example: 18px gives CInt(18 * 2 / 3 / 2) = 6. A 3px font gives 1, which the check
            ' below raises to 2.
            Dim tokenSize As Integer = CInt(CInt(fontSize.Value) * 2 / 3 / 2)

            If tokenSize < 2 Then
                tokenSize = 2
            End If

            ' The bitmap is three tokens wide and three tokens tall, plus a third of the font
            ' size, minus one. At 18px it is 18 by 23 pixels.
            listImage = New Bitmap(tokenSize * 3, CInt(fontSize.Value / 3) - 1 + tokenSize * 3)
            graphic = Graphics.FromImage(listImage)

            Select Case tokenType
                Case Renvetro.TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.ListTokenType.Square
                    ' Every shape starts half a token in from the left and half a token below the
                    ' top offset. At 18px the square is 6 by 6 at (3, 8).
                    graphic.FillRectangle(Brushes.Black, New Rectangle(CInt(tokenSize / 2), CInt(fontSize.Value / 3) - 1 + CInt(tokenSize / 2), tokenSize, tokenSize))
                Case Renvetro.TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.ListTokenType.Circle_Open
                    ' Both circles are two tokens across less one pixel, so they are 11 pixels
                    ' wide at 18px.
                    graphic.DrawEllipse(Pens.Black, CInt(tokenSize / 2), CInt(fontSize.Value / 3) - 1 + CInt(tokenSize / 2), 2 * tokenSize - 1, 2 * tokenSize - 1)
                Case Renvetro.TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.ListTokenType.Circle_Closed
                    graphic.FillEllipse(Brushes.Black, CInt(tokenSize / 2), CInt(fontSize.Value / 3) - 1 + CInt(tokenSize / 2), 2 * tokenSize - 1, 2 * tokenSize - 1)
            End Select

            graphic.Save()
            graphic.Dispose()
            ' A token type with no case leaves the new bitmap undrawn, and the caller owns the
            ' returned bitmap.
            Return listImage
        End Function

    End Class

End Namespace
