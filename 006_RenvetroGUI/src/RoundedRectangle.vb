''' <summary>
''' Paints a rounded box with an optional drop shadow and border, and acts as a container whose
''' child area stays clear of the rounded corners. Every property setter stores its value and calls
''' Invalidate. Radius, Shadow, ShadowSize, ShadowPosition and BorderSize change geometry, so their
''' setters also call ResetPaths. On paint, GetMainPath and GetShadowPath lazily build cached paths
''' from GetMainRectangle and GetShadowRectangle, which split the padded client area between box and
''' shadow. A client size change also clears the cache, since both rectangles derive from
''' ClientRectangle.
''' </summary>
Public Class RoundedRectangle

    Public Property ExpandedClientArea() As Boolean
        Get
            Return _expandedClientArea
        End Get
        Set(ByVal value As Boolean)
            _expandedClientArea = value
            Invalidate()
        End Set
    End Property
    Public Property Radius() As Integer
        Get
            Return _radius
        End Get
        Set(ByVal value As Integer)
            _radius = value
            ResetPaths()
            Invalidate()
        End Set
    End Property
    Public Property Shadow() As Boolean
        Get
            Return _shadow
        End Get
        Set(ByVal value As Boolean)
            _shadow = value
            ResetPaths()
            Invalidate()
        End Set
    End Property
    Public Property ShadowSize() As Integer
        Get
            Return _shadowSize
        End Get
        Set(ByVal value As Integer)
            _shadowSize = value
            ResetPaths()
            Invalidate()
        End Set
    End Property
    Public Property ShadowPosition() As ContentAlignment
        Get
            Return _shadowPosition
        End Get
        Set(ByVal value As ContentAlignment)
            _shadowPosition = value
            ResetPaths()
            Invalidate()
        End Set
    End Property
    Public Property Border() As Boolean
        Get
            Return _border
        End Get
        Set(ByVal value As Boolean)
            _border = value
            ' The paths do not depend on Border, so toggling it only changes whether the outline
            ' is stroked and the cache is kept.
            Invalidate()
        End Set
    End Property
    Public Property BorderSize() As Integer
        Get
            Return _borderSize
        End Get
        Set(ByVal value As Integer)
            _borderSize = value
            ResetPaths()
            Invalidate()
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal value As Color)
            _borderColor = value
            Invalidate()
        End Set
    End Property
    Public Property FillColor() As Color
        Get
            Return _fillColor
        End Get
        Set(ByVal value As Color)
            _fillColor = value
            Invalidate()
        End Set
    End Property

    Public Sub New()
        InitializeComponent()

        ' UserPaint, AllPaintingInWmPaint and OptimizedDoubleBuffer make OnPaint draw everything
        ' into one buffer, and SupportsTransparentBackColor allows a transparent background around
        ' the corners and shadow. ResizeRedraw repaints on every resize.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.ContainerControl, True)
    End Sub

    Private _radius As Integer = 8
    Private _shadow As Boolean = False
    Private _shadowSize As Integer = 8
    Private _shadowPosition As ContentAlignment = ContentAlignment.BottomLeft
    Private _border As Boolean = True
    Private _borderSize As Integer = 1
    Private _borderColor As Color = Color.FromArgb(179, 190, 203)
    Private _fillColor As Color = Color.White
    Private _expandedClientArea As Boolean = False

    ''' <summary>
    ''' This is the client area minus Padding on each side, and both the box and the shadow are
    ''' carved out of it.
    ''' </summary>
    Private Function GetOuterRectangle() As Rectangle
        Dim rectangle As Rectangle
        rectangle = ClientRectangle
        rectangle.X += Padding.Left
        rectangle.Y += Padding.Top
        rectangle.Width -= Padding.Left + Padding.Right
        rectangle.Height -= Padding.Top + Padding.Bottom
        Return rectangle
    End Function

    Public Overrides ReadOnly Property DisplayRectangle() As Rectangle
        Get
            Dim rectangle As Rectangle = GetMainRectangle()
            If Not _expandedClientArea Then
                Dim radius_ As Integer = Radius
                If Border Then radius_ -= BorderSize
                ' r − r/√2 is how far a corner arc's 45° point sits in from each edge, and the
                ' margin is twice that. Example: Radius 8 with a 1-pixel border gives r = 7, and 2
                ' × (7 − 4.95) ≈ 4.1, so children are inset by 4 on every side.
                Dim margin As Integer = CInt(2.0R * (radius_ - radius_ / Math.Sqrt(2.0R)))
                rectangle.Inflate(-margin, -margin)
            End If
            Return rectangle
        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        ' Antialiasing smooths the curved corners. The shadow is painted first so the box covers
        ' all of it except the offset edge.
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        If Shadow Then
            ShowShadow(e.Graphics, GetShadowPath())
        End If
        ShowBox(e.Graphics, GetMainPath())
    End Sub

    ''' <summary>
    ''' Paths are built on first paint and reused until the client size or the box geometry changes.
    ''' </summary>
    Private ShadowPath As Drawing2D.GraphicsPath
    Private MainPath As Drawing2D.GraphicsPath

    ''' <summary>
    ''' The path is built once and kept until ResetPaths clears it. It is only called while Shadow
    ''' is set.
    ''' </summary>
    Private Function GetShadowPath() As Drawing2D.GraphicsPath
        If ShadowPath Is Nothing Then
            ShadowPath = GraphicsExtender.GetRoundedRect(GetShadowRectangle(), _radius)
        End If
        Return ShadowPath
    End Function

    Private Function GetMainPath() As Drawing2D.GraphicsPath
        If MainPath Is Nothing Then
            MainPath = GraphicsExtender.GetRoundedRect(GetMainRectangle(), _radius)
        End If
        Return MainPath
    End Function

    ''' <summary>
    ''' The shadow is shrunk by ShadowSize and moved toward the shadow side so it shows past the
    ''' box. Example: a 100×50 client with no padding, BottomLeft, ShadowSize 8 and BorderSize 1
    ''' gives (0,8,91,41) before the inset and (1,9,89,39) after it.
    ''' </summary>
    Private Function GetShadowRectangle() As Rectangle
        If Shadow Then
            Dim shadowRect As Rectangle = GetOuterRectangle()
            shadowRect.Width -= 1
            shadowRect.Height -= 1

            Select Case (ShadowPosition)
                Case ContentAlignment.BottomCenter, ContentAlignment.BottomLeft, ContentAlignment.BottomRight
                    shadowRect.Height -= ShadowSize
                    shadowRect.Y += ShadowSize
                Case ContentAlignment.TopCenter, ContentAlignment.TopLeft, ContentAlignment.TopRight
                    shadowRect.Height -= ShadowSize
            End Select

            Select Case (ShadowPosition)
                Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
                    shadowRect.Width -= ShadowSize
                Case ContentAlignment.BottomRight, ContentAlignment.MiddleRight, ContentAlignment.TopRight
                    shadowRect.Width -= ShadowSize
                    shadowRect.X += ShadowSize
            End Select

            ' The inset is half the border width rounded, and CInt rounds halves to even.
            ' BorderSize 1 gives 1, and BorderSize 2 gives CInt(1.5) = 2.
            Dim inflate As Integer = CInt(_borderSize / 2.0R + 0.5R)
            Return Rectangle.Inflate(shadowRect, -inflate, -inflate)
        End If
    End Function

    ''' <summary>
    ''' The box loses ShadowSize on the sides facing the shadow, so it sits opposite the shadow. The
    ''' same 100×50 BottomLeft example gives (8,0,91,41).
    ''' </summary>
    Private Function GetMainRectangle() As Rectangle
        Dim mainRectangle As Rectangle = GetOuterRectangle()
        ' A rectangle's far edge lies at X + Width, so trimming one pixel keeps the right and
        ' bottom stroke pixels inside the client area.
        mainRectangle.Width -= 1
        mainRectangle.Height -= 1

        If Shadow Then
            Select Case (ShadowPosition)
                Case ContentAlignment.BottomCenter, ContentAlignment.BottomLeft, ContentAlignment.BottomRight
                    mainRectangle.Height -= ShadowSize
                Case ContentAlignment.TopCenter, ContentAlignment.TopLeft, ContentAlignment.TopRight
                    mainRectangle.Height -= ShadowSize
                    mainRectangle.Y += ShadowSize
            End Select

            Select Case (ShadowPosition)
                Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
                    mainRectangle.X += ShadowSize
                    mainRectangle.Width -= ShadowSize
                Case ContentAlignment.BottomRight, ContentAlignment.MiddleRight, ContentAlignment.TopRight
                    mainRectangle.Width -= ShadowSize
            End Select
        End If

        ' A pen strokes centred on the path, so half its width falls outside it. Insetting by the
        ' floor of half the border width keeps the stroke inside: BorderSize 1 gives 0 and
        ' BorderSize 3 gives 1.
        Dim borderOffset As Integer = CInt(Math.Floor(_borderSize / 2.0R))
        Return Rectangle.Inflate(mainRectangle, -borderOffset, -borderOffset)
    End Function

    Private Sub ShowShadow(ByVal Graphics As System.Drawing.Graphics, ByVal Path As System.Drawing.Drawing2D.GraphicsPath)
        ' For a path gradient, position 0 is the path boundary and 1 is its centre. The shadow
        ' therefore fades from transparent at the edge to 180-alpha dim gray 10% of the way
        ' inward, then stays solid.
        Using shadowGradient As New Drawing2D.PathGradientBrush(Path)
            shadowGradient.WrapMode = Drawing2D.WrapMode.Clamp

            Dim colorBlend As New Drawing2D.ColorBlend(3)
            colorBlend.Colors = New Color() {Color.Transparent, Color.FromArgb(180, Color.DimGray), Color.FromArgb(180, Color.DimGray)}
            colorBlend.Positions = New Single() {0.0F, 0.1F, 1.0F}
            shadowGradient.InterpolationColors = colorBlend

            GraphicsExtender.FillRoundRectangle(Graphics, shadowGradient, Path)
        End Using
    End Sub

    Private Sub ShowBox(ByVal Graphics As System.Drawing.Graphics, ByVal Path As System.Drawing.Drawing2D.GraphicsPath)
        ' The fill comes first, and the border is then stroked on the same path so it draws over
        ' the fill's edge.
        Using fillBrush As New SolidBrush(FillColor)
            GraphicsExtender.FillRoundRectangle(Graphics, fillBrush, Path)
        End Using
        If Border Then
            Using borderPen As New Pen(BorderColor, CSng(BorderSize))
                GraphicsExtender.DrawRoundRectangle(Graphics, borderPen, Path)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Both rectangles derive from ClientRectangle, so the cached paths are stale after a resize.
    ''' ResizeRedraw then triggers the repaint.
    ''' </summary>
    Private Sub RoundedRectangle_ClientSizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.ClientSizeChanged
        ResetPaths()
    End Sub

    ''' <summary>
    ''' The cached paths are disposed and cleared so the next paint rebuilds them from the current
    ''' geometry.
    ''' </summary>
    Private Sub ResetPaths()
        If ShadowPath IsNot Nothing Then ShadowPath.Dispose()
        If MainPath IsNot Nothing Then MainPath.Dispose()
        ShadowPath = Nothing
        MainPath = Nothing
    End Sub
End Class
