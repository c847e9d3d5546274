''' <summary>
''' A command link: a flat button showing its Text with a Description beneath. On Vista or later
''' the system's command-link button draws it; elsewhere the control draws both lines itself.
''' </summary>
Public Class CommandLink
    Inherits Button

    ''' <summary>
    ''' Never Nothing, because the Description setter turns Nothing into an empty string, so SetNote
    ''' and OnPaint can pass it on as it is.
    ''' </summary>
    Private _description As String = String.Empty

    Public Sub New()
        ' With the system style the native command-link button draws itself; otherwise the button
        ' is flat, borderless and top-aligned, and OnPaint below draws it.
        If NativeMethods.IsVistaOrLater Then
            FlatStyle = Windows.Forms.FlatStyle.System
        Else
            FlatStyle = Windows.Forms.FlatStyle.Flat
            FlatAppearance.BorderSize = 0
            TextAlign = ContentAlignment.TopLeft
        End If
        Size = New Size(300, 58)
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            If NativeMethods.IsVistaOrLater Then
                ' BS_COMMANDLINK is added to the window style when the handle is created, so the
                ' native control is a command link and not a push button.
                cp.Style = cp.Style Or NativeMethods.BS_COMMANDLINK
            End If
            Return cp
        End Get
    End Property

    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = If(value, String.Empty)
            SetNote()
            Invalidate()
        End Set
    End Property

    Private Sub SetNote()
        ' BCM_SETNOTE can be sent only once a handle exists; OnHandleCreated calls SetNote again,
        ' so a description set earlier still reaches the control.
        If NativeMethods.IsVistaOrLater AndAlso IsHandleCreated Then
            NativeMethods.SendMessage(Handle, NativeMethods.BCM_SETNOTE, IntPtr.Zero, _description)
        End If
    End Sub

    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)
        SetNote()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If NativeMethods.IsVistaOrLater Then
            MyBase.OnPaint(e)
            Return
        End If
        ' The background turns ControlLight while the mouse is inside the client area.
        ' OnMouseEnter and OnMouseLeave invalidate so this highlight follows the mouse.
        e.Graphics.Clear(If(ClientRectangle.Contains(PointToClient(MousePosition)), SystemColors.ControlLight, BackColor))
        Dim arrowWidth As Integer = 20
        TextRenderer.DrawText(e.Graphics, ChrW(&H2192), Font, New Rectangle(4, 6, arrowWidth, Font.Height), SystemColors.HotTrack, TextFormatFlags.Left)
        Using titleFont As New Font(Font.FontFamily, Font.Size * 1.25F)
            ' The title starts 6 pixels past the 20-pixel arrow column and uses 1.25 times the
            ' control's font size. For example, a 300-pixel-wide control gets a title box 270
            ' pixels wide at x 26.
            Dim titleRect As New Rectangle(arrowWidth + 6, 6, Width - arrowWidth - 10, titleFont.Height)
            TextRenderer.DrawText(e.Graphics, Text, titleFont, titleRect, SystemColors.HotTrack, TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
            ' The description takes the rest of the height, 2 pixels below the title and as wide
            ' as it, and wraps at word breaks.
            Dim noteRect As New Rectangle(titleRect.Left, titleRect.Bottom + 2, titleRect.Width, Height - titleRect.Bottom - 4)
            TextRenderer.DrawText(e.Graphics, _description, Font, noteRect, ForeColor, TextFormatFlags.Left Or TextFormatFlags.WordBreak)
        End Using
        If Focused AndAlso ShowFocusCues Then
            ControlPaint.DrawFocusRectangle(e.Graphics, ClientRectangle)
        End If
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        Invalidate()
    End Sub
End Class
