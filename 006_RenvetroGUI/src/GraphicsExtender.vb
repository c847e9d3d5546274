Imports System.Drawing.Drawing2D

''' <summary>
''' Rounded-rectangle paths and the fill and outline drawn on them. Radius is the corner's arc
''' size, as in PrettyBox.
''' </summary>
Public NotInheritable Class GraphicsExtender
    Private Sub New()
    End Sub

    Public Shared Function GetRoundedRect(ByVal baseRect As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim path As New GraphicsPath()
        ' An arc needs a positive size, so a zero radius or an empty rectangle gives square corners.
        radius = Math.Min(radius, Math.Min(baseRect.Width, baseRect.Height))
        If radius <= 0 Then
            path.AddRectangle(baseRect)
            Return path
        End If
        path.AddArc(baseRect.Left, baseRect.Top, radius, radius, 180, 90)
        path.AddArc(baseRect.Right - radius, baseRect.Top, radius, radius, 270, 90)
        path.AddArc(baseRect.Right - radius, baseRect.Bottom - radius, radius, radius, 0, 90)
        path.AddArc(baseRect.Left, baseRect.Bottom - radius, radius, radius, 90, 90)
        path.CloseFigure()
        Return path
    End Function

    Public Shared Sub FillRoundRectangle(ByVal graphics As Graphics, ByVal brush As Brush, ByVal path As GraphicsPath)
        graphics.FillPath(brush, path)
    End Sub

    Public Shared Sub DrawRoundRectangle(ByVal graphics As Graphics, ByVal pen As Pen, ByVal path As GraphicsPath)
        graphics.DrawPath(pen, path)
    End Sub
End Class
