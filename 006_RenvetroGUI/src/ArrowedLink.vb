''' <summary>
''' A LinkLabel that keeps the control's own cursor (the arrow) over its link instead of the hand.
''' </summary>
Public Class ArrowedLink
    Inherits LinkLabel

    Private Const WM_SETCURSOR As Integer = &H20

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_SETCURSOR Then
            Windows.Forms.Cursor.Current = Me.Cursor
            m.Result = New IntPtr(1)
            Return
        End If
        MyBase.WndProc(m)
    End Sub
End Class
