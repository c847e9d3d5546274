''' <summary>
''' An auto-sized label with its text centred vertically on the left, whose font can be made bold or
''' grown by a size offset. Each change builds a new Font through a GetFont overload that falls back
''' when the family rejects the requested style.
''' </summary>
Public Class Label
    Inherits System.Windows.Forms.Label

    Property Bold As Boolean
        Get
            Return Font.Bold
        End Get
        Set(value As Boolean)
            If value Then
                Font = GetFont(Font, FontStyle.Bold)
            Else
                Font = GetFont(Font, FontStyle.Regular)
            End If
        End Set
    End Property
    Private Shared Function GetFont(Font As Drawing.Font, Style As System.Drawing.FontStyle) As System.Drawing.Font
        Try
            Return New Drawing.Font(Font, Style)
        Catch ex As ArgumentException
            ' If the family lacks the style, the current font is kept, so Bold can still read
            ' False after being set to True.
            Return Font
        End Try
    End Function

    Private _addSize As Integer
    Property AddSize As Integer
        Get
            Return _addSize
        End Get
        Set(value As Integer)
            _addSize = value
            ' The offset is added to the current size each time: setting 2 on a size-9 font gives
            ' 11, and setting 2 again gives 13.
            Font = GetFont(Font, _addSize, Font.Style)
        End Set
    End Property

    Private Shared Function GetFont(Font As System.Drawing.Font, SizeOffset As Integer, Optional Style As FontStyle = Drawing.FontStyle.Regular) As System.Drawing.Font
        Try
            Return New Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As ArgumentException
            Return New Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function

    Sub New()
        AutoSize = True
        TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    End Sub
End Class
