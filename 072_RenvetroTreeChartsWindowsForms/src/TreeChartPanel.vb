' A Panel whose background painting can be switched off by setting UseOnPaintBackground to False,
' while normal painting still goes to the base class.
Imports System.Windows.Forms

Public Class TreeChartPanel
    Inherits Panel
    Public UseOnPaintBackground As Boolean = True

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        If UseOnPaintBackground Then
            MyBase.OnPaintBackground(pevent)
        End If
    End Sub

End Class
