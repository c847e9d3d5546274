''' <summary>
''' A plain separator: draws one line of PenWidth in Color along the middle of the control,
''' across its width (Horizontal) or down its height (Vertical).
''' </summary>
Public Class Line
    Inherits Control

    Private _color As Color = SystemColors.ControlDark
    Private _orientation As Orientation = Orientation.Horizontal
    Private _penWidth As Integer = 1

    Public Sub New()
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        ' The control is neither selectable nor a tab stop, so focus passes over the separator.
        SetStyle(ControlStyles.Selectable, False)
        TabStop = False
    End Sub

    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
            Invalidate()
        End Set
    End Property

    Public Property Orientation() As Orientation
        Get
            Return _orientation
        End Get
        Set(ByVal value As Orientation)
            _orientation = value
            Invalidate()
        End Set
    End Property

    Public Property PenWidth() As Integer
        Get
            Return _penWidth
        End Get
        Set(ByVal value As Integer)
            _penWidth = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' A new pen is made for each paint in the current Color and PenWidth and is disposed
        ' afterwards.
        Using linePen As New Pen(_color, _penWidth)
            If _orientation = Orientation.Horizontal Then
                ' (Height - PenWidth)/2 plus half the pen reduces to Height/2, so the line sits in
                ' the middle whatever its width. For example, Height 10 and PenWidth 2 give y = 4
                ' + 1 = 5.
                Dim y As Single = (Height - _penWidth) / 2.0F + _penWidth / 2.0F
                e.Graphics.DrawLine(linePen, 0.0F, y, CSng(Width), y)
            Else
                ' The same centring, taken across the width, for a vertical line.
                Dim x As Single = (Width - _penWidth) / 2.0F + _penWidth / 2.0F
                e.Graphics.DrawLine(linePen, x, 0.0F, x, CSng(Height))
            End If
        End Using
    End Sub
End Class
