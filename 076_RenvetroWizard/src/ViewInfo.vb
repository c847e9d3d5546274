' Pairs a view object with the title shown for it, both as public fields.
Option Strict On
Option Explicit On

Public Class ViewInfo
    Public View As Object
    Public Title As String
    Public Sub New(ByVal View As Object, ByVal ExtraInfo As Object, ByVal Title As String)
        Me.View = View
        Me.Title = Title
    End Sub
End Class
