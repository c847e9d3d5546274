' Draws a Panel as a rounded box split horizontally into two gradient bands with a border on top.
' OnPaint insets the client area by about half the border width, splits that area by TopPortion
' into TopRect and BottomRect, and fills each band with a horizontal gradient that fades to white.
' The fills use helper paths that round only each band's outer corners. The full rounded outline
' is then stroked over both bands. TopRect and BottomRect are public and recomputed on every
' paint, so they only hold the geometry of the most recent paint.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Layout

Public Class PrettyBox
    Inherits Panel
    ''' <summary>
    ''' Used as both width and height of each corner arc's bounding square, so it acts as the corner
    ''' diameter; the default of 80 gives curves 40 pixels deep.
    ''' </summary>
    Dim _radius As Int32 = 80
    Dim _borderColor As Color = Color.Black
    Dim _borderSize As Int32 = 2

    Dim _topColor As Color = Color.Azure
    Dim _bottomColor As Color = Color.Beige
    ''' <summary>
    ''' Fraction of the inset height given to the top band; 0.3 gives the top 30 percent and the
    ''' bottom the rest.
    ''' </summary>
    Dim _topPortion As Single = 0.3
    Public TopRect As Rectangle
    Public BottomRect As Rectangle

    Sub New()
        ' Geometry depends entirely on the client size, so the whole surface must repaint on every
        ' resize, not just the newly exposed strip.
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.ContainerControl, True)
    End Sub

    ''' <summary>
    ''' None of these setters invalidates the control, so a changed value only appears after the
    ''' next repaint triggered elsewhere.
    ''' </summary>
    Public Property Radius() As Int32
        Get
            Return _radius
        End Get
        Set(ByVal value As Int32)
            _radius = value
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal value As Color)
            _borderColor = value
        End Set
    End Property
    Public Property BorderSize() As Int32
        Get
            Return _borderSize

        End Get
        Set(ByVal value As Int32)
            _borderSize = value

        End Set
    End Property

    Public Property TopColor() As Color
        Get
            Return _topColor
        End Get
        Set(ByVal value As Color)
            _topColor = value
        End Set
    End Property

    Public Property BottomColor() As Color
        Get
            Return _bottomColor
        End Get
        Set(ByVal value As Color)
            _bottomColor = value
        End Set
    End Property

    Public Property TopPortion() As Single
        Get
            Return _topPortion
        End Get
        Set(ByVal value As Single)
            _topPortion = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim topHeight, bottomHeight As Integer
        Dim topPath, bottomPath, Path As GraphicsPath
        Dim tltPenDths As Integer
        Dim newDrawRect As Rectangle

        MyBase.OnPaint(e)
        e.Graphics.SmoothingMode = SmoothingMode.HighQuality
        ' The pen is centred on the path, so about half its width falls outside; CInt rounds half
        ' to even, so BorderSize 2 gives 1.5 → 2, BorderSize 3 gives 2.0 → 2, and BorderSize 4
        ' gives 2.5 → 2.
        tltPenDths = CInt(BorderSize / 2 + 0.5)

        'define the rectangle that needs to be drawn
        'this rectangle is based on the clientrectangle
        newDrawRect = Rectangle.Inflate(ClientRectangle, tltPenDths * -1, tltPenDths * -1)
        ' The outline path spans the whole inset rectangle, while the two fill paths below each
        ' cover one band.
        Path = GetRoundedRect(newDrawRect, Radius)

        ' Example: an inset height of 100 with TopPortion 0.3 gives topHeight 30 and bottomHeight
        ' 70, and the bottom band starts 30 pixels lower.
        topHeight = CInt(newDrawRect.Height * TopPortion)
        bottomHeight = newDrawRect.Height - topHeight

        ' Rectangle is a structure, so this assignment copies it and changing TopRect.Height
        ' leaves newDrawRect untouched.
        TopRect = newDrawRect
        TopRect.Height = topHeight

        BottomRect = newDrawRect
        BottomRect.Height = bottomHeight
        BottomRect.Y += topHeight

        topPath = GetRoundedRectTop(TopRect, Radius)
        bottomPath = GetRoundedRectBottom(BottomRect, Radius)

        ' The gradient runs left to right, from TopColor at the left edge to white at the right
        ' edge of the band.
        Using topBrush As New LinearGradientBrush(TopRect, TopColor, Color.White, Drawing2D.LinearGradientMode.Horizontal)
            e.Graphics.FillPath(topBrush, topPath)
        End Using

        Using bottomBrush As New LinearGradientBrush(BottomRect, BottomColor, Color.White, Drawing2D.LinearGradientMode.Horizontal)
            e.Graphics.FillPath(bottomBrush, bottomPath)
        End Using
        ' The paths hold GDI+ handles, so they are disposed explicitly once filling is done.
        topPath.Dispose()
        bottomPath.Dispose()


        'draw the border
        Using borderPen As New Pen(BorderColor, BorderSize)
            ' Stroked after both fills so the border lies on top of the gradient edges.
            e.Graphics.DrawPath(borderPen, Path)
        End Using
        Path.Dispose()

    End Sub

    'create the top region (including rounded corners)
    Private Shared Function GetRoundedRectTop(ByVal baseRect As Rectangle, ByVal radius As Int32) As GraphicsPath
        ' Arcs at 180 and 270 degrees trace the top-left and then the top-right corners. The line
        ' from bottom-right to bottom-left, together with CloseFigure, supplies the straight
        ' sides, so the bottom corners stay square where this band meets the bottom band.
        Dim path As New GraphicsPath()

        ' top left arc 
        path.AddArc(baseRect.Left, baseRect.Top, radius, radius, 180, 90)

        ' top right arc 
        path.AddArc(baseRect.Right - radius, baseRect.Top, radius, radius, 270, 90)

        ' bottom line 
        path.AddLine(baseRect.Right, baseRect.Bottom, baseRect.Left, baseRect.Bottom)
        path.CloseFigure()

        Return path
    End Function
    'create the bottom region (including rounded corners)
    Private Shared Function GetRoundedRectBottom(ByVal baseRect As Rectangle, ByVal radius As Int32) As GraphicsPath
        ' Mirror of the top helper: the arcs round the bottom-right and bottom-left corners, and
        ' the top line plus CloseFigure leave the top corners square along the seam.
        Dim path As New GraphicsPath()

        ' bottom right arc 
        path.AddArc(baseRect.Right - radius, baseRect.Bottom - radius, radius, radius, 0, 90)

        ' bottom left arc 
        path.AddArc(baseRect.Left, baseRect.Bottom - radius, radius, radius, 90, 90)

        ' top line 
        path.AddLine(baseRect.Left, baseRect.Top, baseRect.Right, baseRect.Top)

        path.CloseFigure()

        Return path
    End Function
    ''' <summary>
    ''' Adds the four corner arcs clockwise starting at the top right; GraphicsPath joins each arc
    ''' to the next with a straight segment, and CloseFigure joins the top-left arc back to the
    ''' start.
    ''' </summary>
    Private Shared Function GetRoundedRect(ByVal baseRect As Rectangle, ByVal radius As Int32) As GraphicsPath
        Dim path As New GraphicsPath()

        ' top right arc 
        path.AddArc(baseRect.Right - radius, baseRect.Top, radius, radius, 270, 90)

        ' bottom right arc 
        path.AddArc(baseRect.Right - radius, baseRect.Bottom - radius, radius, radius, 0, 90)

        ' bottom left arc 
        path.AddArc(baseRect.Left, baseRect.Bottom - radius, radius, radius, 90, 90)

        ' top left arc 
        path.AddArc(baseRect.Left, baseRect.Top, radius, radius, 180, 90)

        path.CloseFigure()
        Return path
    End Function
End Class
