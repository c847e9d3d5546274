Imports System.Drawing.Drawing2D

''' <summary>
''' A panel whose background is a linear gradient from Color1 to Color2 in the direction of Mode.
''' </summary>
Public Class GradientBox
    Inherits Panel

    Private _color1 As Color = SystemColors.Control
    Private _color2 As Color = SystemColors.ControlLightLight
    Private _mode As LinearGradientMode = LinearGradientMode.Vertical

    Public Sub New()
        ' With UserPaint, AllPaintingInWmPaint and double buffering the gradient is painted in one
        ' pass. ResizeRedraw repaints the whole panel on resize, so the gradient stretches to the
        ' new size.
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
    End Sub

    Public Property Color1() As Color
        Get
            Return _color1
        End Get
        Set(ByVal value As Color)
            _color1 = value
            Invalidate()
        End Set
    End Property

    Public Property Color2() As Color
        Get
            Return _color2
        End Get
        Set(ByVal value As Color)
            _color2 = value
            Invalidate()
        End Set
    End Property

    Public Property Mode() As LinearGradientMode
        Get
            Return _mode
        End Get
        Set(ByVal value As LinearGradientMode)
            _mode = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' A LinearGradientBrush cannot be built on an empty rectangle, so a panel with zero width
        ' or height falls back to the base background.
        If ClientRectangle.Width <= 0 OrElse ClientRectangle.Height <= 0 Then
            MyBase.OnPaintBackground(e)
            Return
        End If
        ' The brush spans the client rectangle, so Color1 lies at the start edge and Color2 at the
        ' far edge in the direction of Mode.
        Using brush As New LinearGradientBrush(ClientRectangle, _color1, _color2, _mode)
            e.Graphics.FillRectangle(brush, ClientRectangle)
        End Using
    End Sub
End Class
