Imports System.Drawing.Drawing2D
Imports Renvetro.GUI

''' <summary>
''' A header band in BackColor with a tab at its top left, TabWidth by TabHeight, whose lower right
''' corner is rounded by Radius and which is filled with the Color1 to Color2 gradient.
''' </summary>
Public Class HeaderTab
    Inherits GradientBox

    ''' <summary>
    ''' The defaults give a 200 by 40 tab with a 20-pixel corner radius.
    ''' </summary>
    Private _TabWidth As Integer = 200
    Private _TabHeight As Integer = 40
    Private _Radius As Integer = 20

    Public Property TabWidth() As Integer
        Get
            Return _TabWidth
        End Get
        Set(ByVal value As Integer)
            ' The setters do no range checks; a width or height of zero or less simply hides the
            ' tab, as the paint code shows.
            _TabWidth = value
            Invalidate()
        End Set
    End Property

    Public Property TabHeight() As Integer
        Get
            Return _TabHeight
        End Get
        Set(ByVal value As Integer)
            _TabHeight = value
            Invalidate()
        End Set
    End Property

    Public Property Radius() As Integer
        Get
            Return _Radius
        End Get
        Set(ByVal value As Integer)
            _Radius = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' The whole band is filled with BackColor first, so the tab is drawn on top of it.
        Using Back As New SolidBrush(BackColor)
            e.Graphics.FillRectangle(Back, ClientRectangle)
        End Using
        ' The tab is clipped to the client area; for example, a control 150 wide with TabWidth 200
        ' gets a tab 150 wide.
        Dim Tab As New Rectangle(0, 0, Math.Min(TabWidth, ClientSize.Width), Math.Min(TabHeight, ClientSize.Height))
        If Tab.Width <= 0 OrElse Tab.Height <= 0 Then Return
        ' The diameter is twice Radius, capped by the tab's shorter side and at least 1: with the
        ' defaults min(40, 40) gives 40, Radius 30 still gives 40, and Radius 0 gives 1.
        Dim Diameter As Integer = Math.Max(1, Math.Min(Radius * 2, Math.Min(Tab.Width, Tab.Height)))
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        Using Shape As New GraphicsPath
            Shape.AddLine(Tab.Left, Tab.Top, Tab.Right, Tab.Top)
            ' The arc sweeps from the right edge down to the bottom edge, and the path joins it to
            ' the end of the top line.
            Shape.AddArc(Tab.Right - Diameter, Tab.Bottom - Diameter, Diameter, Diameter, 0, 90)
            Shape.AddLine(Tab.Right - Diameter \ 2, Tab.Bottom, Tab.Left, Tab.Bottom)
            ' Closing the figure draws the left edge back up to the start.
            Shape.CloseFigure()
            ' The gradient spans the clipped tab rectangle, using the base class's colours and
            ' Mode.
            Using Fill As New LinearGradientBrush(Tab, Color1, Color2, Mode)
                e.Graphics.FillPath(Fill, Shape)
            End Using
        End Using
    End Sub
End Class
