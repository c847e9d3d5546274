' Paints a round button with a chevron that flips with the Expanded state. A click toggles
' Expanded; the setter stores the value, raises ExpandedChanged and then repaints at once with
' Refresh. MouseEnter and MouseLeave swap the border and both gradient colours between a hover set
' and the default set, then repaint. OnPaint centres a circle whose diameter is the smaller client
' dimension and draws the chevron inside it, scaled to that diameter.
Imports System.Drawing.Drawing2D

Public Class ProgressiveDisclosureButton
    Private Bordercolor As Color = Color.FromArgb(143, 143, 143)
    Private FillColor1 As Color = Color.FromArgb(246, 246, 246)
    Private FillColor2 As Color = Color.FromArgb(198, 198, 198)
    Public Event ExpandedChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Expanded raises ExpandedChanged on every assignment, even when the value does not change.
    ''' </summary>
    Private _Expanded As Boolean = False
    Public Property Expanded() As Boolean
        Get
            Expanded = _Expanded
        End Get
        Set(ByVal value As Boolean)
            _Expanded = value
            RaiseEvent ExpandedChanged(Me, EventArgs.Empty)
            Refresh()
        End Set
    End Property
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        'Calculate arrow position
        Dim diameter As Integer = Math.Min(ClientRectangle.Width, ClientRectangle.Height)
        ' Example: a 40×24 client area gives diameter 24, XOffset 8 and YOffset 0, so the circle
        ' is centred horizontally.
        Dim YOffset As Double = (ClientRectangle.Height - diameter) / 2
        Dim XOffset As Double = (ClientRectangle.Width - diameter) / 2

        'Draw Border
        e.Graphics.SmoothingMode = SmoothingMode.HighQuality
        ' Inset by 1 and shrunk by 2 so the 1-pixel border stays inside the client area.
        Dim Border As RectangleF = New RectangleF(XOffset + 1, YOffset + 1, diameter - 2, diameter - 2)
        Dim CircleBrush As New LinearGradientBrush(Border, FillColor1, FillColor2, LinearGradientMode.Vertical)
        e.Graphics.FillEllipse(CircleBrush, Border)
        Using BorderPen As New Pen(Bordercolor)
            e.Graphics.DrawEllipse(BorderPen, Border)
        End Using
        CircleBrush.Dispose()

        'Draw arrow
        Dim Left As Double = XOffset + CSng(diameter / 4)
        Dim Middle As Double
        Dim Right As Double
        ' The variable named Right holds the y of both chevron ends. When expanded, the middle
        ' point (diameter/3 = 8 for 24) sits above the ends (14.4), so the chevron points up; when
        ' collapsed, the two swap and it points down.
        If _Expanded Then
            Middle = YOffset + CSng(diameter / 3)
            Right = YOffset + CSng((diameter * 3) / 5)
        Else
            Middle = YOffset + CSng((diameter * 3) / 5)
            Right = YOffset + CSng(diameter / 3)
        End If
        ' The stroke scales with the circle, for example 2.4 pixels for a diameter of 24.
        Dim ArrowPen As New Pen(Color.Black, diameter / 10)
        e.Graphics.DrawLines(ArrowPen, {New PointF(Left, Right), New PointF(XOffset + diameter / 2, Middle), New PointF(2 * XOffset + diameter - Left, Right)})
        ArrowPen.Dispose()
    End Sub

    Private Sub Me_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Expanded = Not _Expanded
    End Sub


    Private Sub Me_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' The hover colours stay set until MouseLeave restores the defaults.
        Bordercolor = Color.FromArgb(77, 138, 183)
        FillColor1 = Color.FromArgb(240, 248, 254)
        FillColor2 = Color.FromArgb(159, 207, 233)
        Refresh()
    End Sub

    Private Sub Me_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        Bordercolor = Color.FromArgb(143, 143, 143)
        FillColor1 = Color.FromArgb(246, 246, 246)
        FillColor2 = Color.FromArgb(198, 198, 198)
        Refresh()
    End Sub
End Class
